' Moves every reference to one user code onto another user code across several tables. On load,
' both drop-downs are filled with the codes from Kullanicilar. The button checks that both codes
' are chosen and different. Check1 reassigns project task columns in ProjeAltGorev and in each
' company's ProjeGorevler table. Check2 reassigns the security and field-heading rows.
Imports System.Data.SqlClient
Public Class KULLANICIDEVIR

    Private Sub KULLANICIDEVIR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim BAGLANTI As New SqlClient.SqlConnection(CONNECTION)
        If BAGLANTI.State = ConnectionState.Closed Then BAGLANTI.Open()
        ' Both lists are filled from the same rows, so the source and target choices match.
        Dim kmt As New SqlCommand("Select KullaniciKodu  from [dbo].[Kullanicilar]", BAGLANTI)
        Dim oku As SqlDataReader = kmt.ExecuteReader
        While oku.Read
            Combo1.Items.Add(oku("KullaniciKodu").ToString)
            Combo2.Items.Add(oku("KullaniciKodu").ToString)
        End While
        BAGLANTI.Close()
        BAGLANTI.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Combo1.Text = "" Then
            MsgBox("Lütfen Kaynak Kullanıcı Seçiniz!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Kullanıcı Adı Kontrolü")
            Exit Sub
        End If
        If Combo2.Text = "" Then
            MsgBox("Lütfen İlgili Kullanıcı Seçiniz!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Kullanıcı Adı Kontrolü")
            Exit Sub
        End If
        ' The comparison uses trimmed text, so "AB " and "AB" count as the same user and are
        ' rejected. The updates below also use the trimmed values.
        If Trim(Combo1.Text) = Trim(Combo2.Text) Then
            MsgBox("Kullanıcı Kodları Aynı Olamaz!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Aras")
            Exit Sub
        End If
        If Check1.Checked = True Then
            Dim BAGLANTI2 As New SqlClient.SqlConnection(CONNECTION)
            If BAGLANTI2.State = ConnectionState.Closed Then BAGLANTI2.Open()
            ' Single quotes are doubled so a code such as O'NEIL stays one literal. Kullanan and
            ' Kullanan2 are reassigned by separate statements, so a row matching in both columns
            ' gets both updated.
            Call ClassFunction.TablodaInsertDeleteUpdate("update [dbo].[ProjeAltGorev] set Kullanan='" & Replace(Trim(Combo2.Text), "'", "''") & "' where Kullanan='" & Replace(Trim(Combo1.Text), "'", "''") & "'  ")
            Call ClassFunction.TablodaInsertDeleteUpdate("update [dbo].[ProjeAltGorev] set Kullanan2='" & Replace(Trim(Combo2.Text), "'", "''") & "' where Kullanan2='" & Replace(Trim(Combo1.Text), "'", "''") & "'  ")
            ' Each company code read here becomes the first bracketed part of that company's
            ' ProjeGorevler table name.
            Dim kmt As New SqlCommand("Select SirketKod  from [" & DATABASENAME & "].[dbo].[Sirketler]", BAGLANTI2)
            Dim oku As SqlDataReader = kmt.ExecuteReader
            Dim SirketKod As String = ""
            While oku.Read
                SirketKod = oku("SirketKod").ToString
                Try
                    ' Closing brackets in the company code are doubled so it stays a single
                    ' identifier. An exception for one company is discarded, and the loop moves on
                    ' to the next company.
                    Call ClassFunction.TablodaInsertDeleteUpdate("update [" & Replace(SirketKod, "]", "]]") & "].[ProjeGorevler] set Kullanan='" & Replace(Trim(Combo2.Text), "'", "''") & "' where Kullanan='" & Replace(Trim(Combo1.Text), "'", "''") & "'  ")
                    Call ClassFunction.TablodaInsertDeleteUpdate("update [" & Replace(SirketKod, "]", "]]") & "].[ProjeGorevler] set Kullanan2='" & Replace(Trim(Combo2.Text), "'", "''") & "' where Kullanan2='" & Replace(Trim(Combo1.Text), "'", "''") & "'  ")
                Catch ex As Exception
                End Try

            End While
            BAGLANTI2.Close()
        End If
        ' This runs independently of Check1, so either group, both or neither may run. The
        ' completion message appears in every case.
        If Check2.Checked = True Then
            Call ClassFunction.TablodaInsertDeleteUpdate("update dbo.GuvenlikAyarlari set Kullanici='" & Replace(Trim(Combo2.Text), "'", "''") & "' where Kullanici='" & Replace(Trim(Combo1.Text), "'", "''") & "'  ")
            ' Only KodSahaBasliklari rows with these two KartTipi values are moved. Other card
            ' types keep the source user.
            Call ClassFunction.TablodaInsertDeleteUpdate("update dbo.KodSahaBasliklari set Kullanan='" & Replace(Trim(Combo2.Text), "'", "''") & "' where Kullanan='" & Replace(Trim(Combo1.Text), "'", "''") & "' and KartTipi='CHKKARTTIPI' ")
            Call ClassFunction.TablodaInsertDeleteUpdate("update dbo.KodSahaBasliklari set Kullanan='" & Replace(Trim(Combo2.Text), "'", "''") & "' where Kullanan='" & Replace(Trim(Combo1.Text), "'", "''") & "' and KartTipi='SIRKETYETKI' ")

        End If
        MsgBox("İşlem Tamamlanmıştır")
    End Sub
End Class
