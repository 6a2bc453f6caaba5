' Renumbers the EvrakNo column of one company's MuhasebeIsletme rows that match a chosen IslemTipi
' and date range, giving consecutive numbers from a start value the user enters. Load fills the
' company list. The button handler reads the matching rows in order on one connection and writes
' each new number through a second connection inside a single transaction, which is committed only
' after the last row. Rows that shared an EvrakNo before still share one afterwards.
Imports System.Data.SqlClient
Public Class ISLETMEKAYITNODUZENLEME

    Private Sub ISLETMEKAYITNODUZENLEME_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each entry is "code - name"; the button handler later takes the schema name from the
        ' first three characters of the chosen text.
        Dim Baglanti As New SqlConnection(CONNECTION)
        If Baglanti.State = ConnectionState.Closed Then Baglanti.Open()
        Dim komut As New SqlCommand("Select SirketKod,SirketAdi  from [dbo].[Sirketler]", Baglanti)
        Dim Okuyucu As SqlDataReader = komut.ExecuteReader
        While Okuyucu.Read()
            Combo1.Items.Add(Okuyucu("SirketKod").ToString() + " - " + Okuyucu("SirketAdi").ToString())
        End While
        Baglanti.Close()
        Baglanti.Dispose()
        Combo1.Text = "Tümü"
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Combo1.Text = "" Then
            MsgBox("Lütfen Şirket Seçiniz!", MsgBoxStyle.Critical, "Şirket Adı Kontrolü")
            Exit Sub
        End If

        If OzelCombobox1.Text = "" Then
            MsgBox("Lütfen İşlem Tipi Seçiniz!", MsgBoxStyle.Critical, "İşlem Tipi Kontrolü")
            Exit Sub
        End If

        If Text5.Text = "" Then
            Text5.Text = "1"
        End If

        ' Doubling ] keeps the schema name inside the bracketed identifier, since it is
        ' concatenated into the SQL text rather than passed as a parameter.
        Dim Sirket As String = Replace(Microsoft.VisualBasic.Left(Combo1.Text, 3), "]", "]]")

        ' Converting the masked text to Date throws if the box does not hold a valid date.
        Dim Tarih1 As Date = MaskEdBox1.Text
        Dim Tarih2 As Date = MaskEdBox2.Text

        Dim Sorgu As String = ""
        Sorgu = ("select * from [" & Sirket & "].[MuhasebeIsletme] where IslemTipi=@IslemTipi and Tarih>=@Tarih1 and Tarih<=@Tarih2 ORDER BY Tarih, EvrakNo, Row_ID")

        Using Baglanti1 As New SqlConnection(CONNECTION)
            If Baglanti1.State = ConnectionState.Closed Then Baglanti1.Open()

            ' A second connection is needed because the first stays busy with the open reader
            ' while the updates run; without multiple active result sets, commands on the reader's
            ' connection would fail.
            Using Baglanti2 As New SqlConnection(CONNECTION)
                If Baglanti2.State = ConnectionState.Closed Then Baglanti2.Open()
                Dim Islem As SqlTransaction = Baglanti2.BeginTransaction()
                Dim Komut1 As New SqlCommand(Sorgu, Baglanti1)
                Komut1.Parameters.AddWithValue("@IslemTipi", OzelCombobox1.Text)
                Komut1.Parameters.AddWithValue("@Tarih1", Tarih1)
                Komut1.Parameters.AddWithValue("@Tarih2", Tarih2)
                Dim Reader1 As SqlDataReader = Komut1.ExecuteReader

                ' Start number for the renumbering; an empty box was set to 1 above.
                Dim sayac_evrakno As Double = Text5.Text

                Dim OncekiEvrakNo As Double
                Dim sayac As Double = 0
                ' Worked example: rows with original EvrakNo 7, 7, 12, 15, 15 and start 1 become
                ' 1, 1, 2, 3, 3, because the number grows only when a row's original value differs
                ' from the previous row's.
                While Reader1.Read
                    ' The first row takes the start number unchanged and seeds the value the later
                    ' rows are compared against.
                    If sayac = 0 Then
                        OncekiEvrakNo = Trim(Reader1("EvrakNo").ToString())
                        Dim Guncelle As New SqlCommand("UPDATE [" & Sirket & "].[MuhasebeIsletme] set EvrakNo=@EvrakNo where Row_ID=@Row_ID ", Baglanti2, Islem)
                        Guncelle.Parameters.AddWithValue("@EvrakNo", sayac_evrakno)
                        Guncelle.Parameters.AddWithValue("@Row_ID", Trim(Reader1("Row_ID").ToString()))
                        Guncelle.ExecuteNonQuery()
                        Guncelle.Parameters.Clear()
                        Guncelle.Dispose()
                    Else
                        If OncekiEvrakNo <> Trim(Reader1("EvrakNo").ToString()) Then
                            sayac_evrakno += 1
                        End If
                        OncekiEvrakNo = Trim(Reader1("EvrakNo").ToString())

                        Dim Guncelle2 As New SqlCommand("UPDATE [" & Sirket & "].[MuhasebeIsletme] set EvrakNo=@EvrakNo where Row_ID=@Row_ID ", Baglanti2, Islem)
                        Guncelle2.Parameters.AddWithValue("@EvrakNo", sayac_evrakno)
                        Guncelle2.Parameters.AddWithValue("@Row_ID", Trim(Reader1("Row_ID").ToString()))
                        Guncelle2.ExecuteNonQuery()
                        Guncelle2.Parameters.Clear()
                        Guncelle2.Dispose()
                    End If
                    sayac += 1
                End While
                ' Commit happens only after every row is updated; an exception before this leaves
                ' the transaction uncommitted, and disposing the connection rolls it back.
                Islem.Commit()
                Komut1.Dispose()
                Reader1.Close()
            End Using
        End Using
        MsgBox("İşlem Tamamlanmıştır", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Builds year.month.day without zero padding, so month 3 and day 9 end in ".3.9".
    ''' </summary>
    Private Function TARIHFORMATI(Tarih As Date) As String
        Return Tarih.Year & "." & Tarih.Month.ToString & "." & Tarih.Day
    End Function

    Private Sub Combo2_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs)

    End Sub
End Class
