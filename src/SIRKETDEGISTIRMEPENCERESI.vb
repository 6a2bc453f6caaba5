' Lets the user rename a company record. The button handler checks that the code and short-name
' boxes are filled and asks for confirmation before calling the update routine. That routine
' writes the trimmed name to the Sirketler row with the trimmed code, closes this window and
' reloads the SIRKETACILIS list.
Imports System.Data.SqlClient
Public Class SIRKETDEGISTIRMEPENCERESI

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A connection built from CONNECTIONMASTER is opened and disposed before validation, so a
        ' failed open throws before any input check.
        Using MasterBaglanti As New SqlConnection(CONNECTIONMASTER)
            If MasterBaglanti.State = ConnectionState.Closed Then
                MasterBaglanti.Open()
            End If
        End Using

        ' These checks use the raw text, while the update uses the trimmed values.
        If MaskEdBox1.Text = "" Then
            MsgBox("Şirket Kodu Boş Geçilemez!", MsgBoxStyle.Critical, "Şirket Kodu Kontrolü")
            Exit Sub
        End If

        If Text2.Text = "" Then
            MsgBox("Şirket Kısa Adı Boş Geçilemez!", MsgBoxStyle.Critical, "Şirket Kodu Kontrolü")
            Exit Sub
        End If



        If MsgBox(MaskEdBox1.Text & " Nolu Şirket Bilgileri Değiştirilecek Emin Misiniz?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "BRIRETEC") = MsgBoxResult.Yes Then
            SIRKETACILISBILGI()

        End If

    End Sub
    Private Sub SIRKETACILISBILGI()


        Dim SirketKod As String = Trim(MaskEdBox1.Text)


        Dim SQLConnection1 As New SqlConnection(CONNECTION)
        If SQLConnection1.State = ConnectionState.Closed Then
            SQLConnection1.Open()
        End If
        Dim cmd As SqlCommand
        cmd = SQLConnection1.CreateCommand()
        cmd.Connection = SQLConnection1
        ' If no row has this code, the update changes nothing and raises no error, and the success
        ' message still shows.
        cmd.CommandText = "update [dbo].[Sirketler] SET SirketAdi=@SirketAdi where SirketKod=@SirketKod  "

        cmd.Parameters.AddWithValue("@SirketKod", SirketKod)
        cmd.Parameters.AddWithValue("@SirketAdi", Trim(Text2.Text))

        cmd.ExecuteNonQuery()
        cmd.Parameters.Clear()
        SQLConnection1.Close()

        MsgBox("ŞirketBilgileri Değiştirilmiştir..!", MsgBoxStyle.Critical, "BRIRETEC")
        Me.Close()
        ' Runs after Me.Close, so the SIRKETACILIS list reloads with the new name.
        SIRKETACILIS.Listele()
    End Sub

End Class
