' Renumbers the EvrakNo column of one document table within a company schema chosen on the form.
' On load, the company combo is filled from the Sirketler table. On button click, the chosen
' document type picks one of four tables. Rows are read in EvrakNo order on one connection, and
' every row is updated on a second connection inside a transaction. Distinct numbers become
' consecutive from 1, while rows that shared a number still share one.
Imports System.Data.SqlClient
Public Class CEKSENETNODUZENLEME

    Private Sub CEKSENETNODUZENLEME_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim conn As New SqlConnection(CONNECTION)

        If conn.State = ConnectionState.Closed Then conn.Open()
        '''Kaynak Şirketler combosunu dolduruyor
        Dim cmdsirketadi As New SqlCommand("Select SirketKod,SirketAdi  from [dbo].[Sirketler]", conn)
        Dim drsirketadi As SqlDataReader
        drsirketadi = cmdsirketadi.ExecuteReader
        While drsirketadi.Read
            ' Each item reads as "code - name". The button handler later takes the first three
            ' characters of this text as the schema name.
            Combo1.Items.Add(drsirketadi("SirketKod").ToString + " - " + drsirketadi("SirketAdi").ToString)
        End While
        conn.Close()
        conn.Dispose()
        ' This sets only the displayed text. No item with this value is added to the list.
        Combo1.Text = "Tümü"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Combo3.Text = "" Then
            MsgBox("Lütfen Evrak Tipi Seçiniz!", MsgBoxStyle.Critical, "Yöntem Kontrolü")
        ElseIf Combo1.Text = "" Then
            MsgBox("Lütfen Şirket Seçiniz!", MsgBoxStyle.Critical, "Şirket Adı Kontrolü")
        Else
            Dim kaynakverisirketadi As String
            ' Doubling "]" keeps the value inside the bracketed schema identifier that it is
            ' concatenated into.
            kaynakverisirketadi = Microsoft.VisualBasic.Left(Combo1.Text, 3).Replace("]", "]]")
            Dim Sorgu As String = ""
            Dim table As String = ""

            ' If the text matches none of the four choices, table stays an empty string.
            If Combo3.Text = "Alınan Çekler" Then table = "AlinanCekler"
            If Combo3.Text = "Alınan Senetler" Then table = "AlinanSenetler"
            If Combo3.Text = "Verilen Çekler" Then table = "VerilenCekler"
            If Combo3.Text = "Verilen Senetler" Then table = "VerilenSenetler"


            ' Ordering by EvrakNo puts equal numbers next to each other, which the loop relies on
            ' to detect where a run of equal numbers ends.
            Sorgu = "select * from [" & kaynakverisirketadi & "].[" & table & "] ORDER BY EvrakNo"

            Using conn As New SqlConnection(CONNECTION)
                If conn.State = ConnectionState.Closed Then conn.Open()
                ' A second connection is needed because conn stays busy with the open reader while
                ' the updates run through conn2 under the Islem transaction.
                Using conn2 As New SqlConnection(CONNECTION)
                    If conn2.State = ConnectionState.Closed Then conn2.Open()
                    Dim Islem As SqlTransaction = conn2.BeginTransaction()
                    Dim cmd As New SqlCommand(Sorgu, conn)
                    Dim dr As SqlDataReader
                    dr = cmd.ExecuteReader
                    ' yenievrakno is the next number to assign. sayac counts rows read so the
                    ' first row can be handled on its own.
                    Dim yenievrakno As Double = 1
                    Dim sayac As Double = 0
                    Dim EvrakNo As Double
                    While dr.Read
                        If sayac = 0 Then
                            ' Remembers the first row's original number, converted from trimmed
                            ' text to Double, for comparison with the following rows.
                            EvrakNo = Trim(dr("EvrakNo").ToString)
                            Dim Guncelle = New SqlCommand("UPDATE [" & kaynakverisirketadi & "].[" & table & "] set EvrakNo=@EvrakNo where Row_ID=@Row_ID ", conn2, Islem)
                            Guncelle.Parameters.AddWithValue("@EvrakNo", yenievrakno)
                            Guncelle.Parameters.AddWithValue("@Row_ID", Trim(dr("Row_ID").ToString))
                            Guncelle.ExecuteNonQuery()
                            Guncelle.Parameters.Clear()
                            Guncelle.Dispose()

                        Else
                            ' The number rises only when the original value changes, so old
                            ' numbers 5, 5, 8, 12 become 1, 1, 2, 3.
                            If EvrakNo <> Trim(dr("EvrakNo").ToString) Then
                                yenievrakno = yenievrakno + 1
                            End If

                            EvrakNo = Trim(dr("EvrakNo").ToString)

                            Dim Guncelle2 = New SqlCommand("UPDATE [" & kaynakverisirketadi & "].[" & table & "] set EvrakNo=@EvrakNo where Row_ID=@Row_ID ", conn2, Islem)
                            Guncelle2.Parameters.AddWithValue("@EvrakNo", yenievrakno)
                            Guncelle2.Parameters.AddWithValue("@Row_ID", Trim(dr("Row_ID").ToString))
                            Guncelle2.ExecuteNonQuery()
                            Guncelle2.Parameters.Clear()
                            Guncelle2.Dispose()

                        End If
                        sayac = sayac + 1
                    End While

                    ' Commit happens only after the reader is exhausted. If an update throws, this
                    ' line is skipped and disposing conn2 ends the transaction without committing.
                    Islem.Commit()
                    cmd.Dispose()
                    dr.Close()
                End Using
            End Using

            MsgBox("İşlem Tamamlanmıştır", MsgBoxStyle.Information)
        End If
    End Sub

    Private Function TARIHFORMATI(ByVal Tarih As DateTime) As String
        ' Month and day are not zero-padded, so month 3 and day 5 appear as "3" and "5".
        Return Tarih.Year & "." & Tarih.Month.ToString & "." & Tarih.Day
    End Function

    ''' <summary>
    ''' The handlers from here down have empty bodies. Those without a Handles clause are not
    ''' attached to any event in this class.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MaskEdBox2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MaskEdBox1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub Combo3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo3.SelectedIndexChanged

    End Sub
End Class
