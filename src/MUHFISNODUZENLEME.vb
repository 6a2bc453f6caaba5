' Renumbers the voucher numbers (FisNo) of accounting rows in one company's MuhasebeIslemleri
' table within a date range. The Load handler fills the company list, and the button handler
' applies one of two numbering methods chosen in Combo3. Each method reads the rows on one
' connection while it writes the updates through a second connection inside a transaction that
' commits after the last row. TARIHFORMATI turns the range bounds into SQL date expressions that
' are inlined into the select text.
Imports System.Data.SqlClient
Public Class MUHFISNODUZENLEME

    Private Sub MUHFISNODUZENLEME_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This connection is only used to list the companies, and it is closed and disposed once
        ' Combo1 is filled.
        Dim KONT As SqlConnection = New SqlConnection(CONNECTION)
        If KONT.State = ConnectionState.Closed Then
            KONT.Open()
        End If

        Combo3.Text = "Her Fişe Yeni Fiş Numarası"

        Dim cmd As SqlCommand = New SqlCommand("Select SirketKod,SirketAdi  from [dbo].[Sirketler]", KONT)
        Dim dataReader As SqlDataReader = cmd.ExecuteReader()
        While dataReader.Read = True
            ' Each entry is "SirketKod - SirketAdi", and Button1 later takes the first three
            ' characters of it as the schema name.
            Combo1.Items.Add(dataReader("SirketKod").ToString + " - " + dataReader("SirketAdi").ToString)
        End While

        KONT.Close()
        KONT.Dispose()

        Combo1.Text = "Tümü"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Combo3.Text = "" Then
            MsgBox("Lütfen Yöntem Seçiniz!", MsgBoxStyle.Critical, "Yöntem Kontrolü")
            Exit Sub
        End If
        If Combo1.Text = "" Then
            MsgBox("Lütfen Şirket Seçiniz!", MsgBoxStyle.Critical, "Şirket Adı Kontrolü")
            Exit Sub
        End If
        ' An empty start number falls back to 1; only the per-voucher method reads it.
        If Text5.Text = "" Then Text5.Text = "1"

        Dim FISTIPI As String = ""
        If Combo2.Text <> "" Then
            FISTIPI = "and FisTipi = @FisTipi"
        Else
            FISTIPI = ""
        End If

        ' The three-character code is used as the schema name in every query below.
        Dim Sirket = Microsoft.VisualBasic.Left(Combo1.Text, 3)

        Dim TARIH1 As Date = CDate(MaskEdBox1.Text)
        Dim TARIH2 As Date = CDate(MaskEdBox2.Text)

        Dim SORGU As String = ""

        ' This runs before either method, so every Kapanış row gets Kod3 '5', and the per-voucher
        ' ordering by Tarih, Kod3 then places those rows by that value within their date.
        ClassFunction.TablodaInsertDeleteUpdate("update [" & Microsoft.VisualBasic.Left(Combo1.Text, 3) & "].MuhasebeIslemleri set Kod3='5' where FisTipi='Kapanış'")
        Dim OncekiFisNo As Double

        If Combo3.Text = "Her Fişe Yeni Fiş Numarası" Then
            SORGU = "select * from [" & Sirket & "].[MuhasebeIslemleri] where Tarih>=" & TARIHFORMATI(TARIH1) & " and Tarih<=" & TARIHFORMATI(TARIH2) & " " & FISTIPI & " ORDER BY Tarih, Kod3,FisNo, Row_ID"
            Using KONT As SqlConnection = New SqlConnection(CONNECTION)
                If KONT.State = ConnectionState.Closed Then
                    KONT.Open()
                End If
                ' A second connection is needed because a SqlConnection cannot run the updates
                ' while its data reader is still open. The transaction lives on this writer
                ' connection only.
                Using KONT2 As SqlConnection = New SqlConnection(CONNECTION)
                    If KONT2.State = ConnectionState.Closed Then
                        KONT2.Open()
                    End If
                    Dim Islem As SqlTransaction = KONT2.BeginTransaction()
                    Dim cmd As SqlCommand = New SqlCommand(SORGU, KONT)
                    If FISTIPI <> "" Then cmd.Parameters.AddWithValue("@FisTipi", Combo2.Text)
                    cmd.CommandTimeout = 100000000
                    Dim dataReader As SqlDataReader = cmd.ExecuteReader()

                    ' Numbering starts from the user's value, so with Text5 = 10 the first voucher
                    ' becomes 10.
                    Dim sayac As Double = CDbl(Text5.Text)

                    Dim OncekiFisTipi As String = ""
                    Dim sayi1 As Double = 0

                    While dataReader.Read = True

                        ' The first row always keeps the start number and only records the type
                        ' and number that later rows are compared against.
                        If sayi1 = 0 Then
                            OncekiFisNo = Trim(dataReader("FisNo").ToString)
                            OncekiFisTipi = Trim(dataReader("FisTipi").ToString)
                            Dim Guncelle As SqlCommand = New SqlCommand("UPDATE [" & Sirket & "].[MuhasebeIslemleri] set FisNo=@FisNo where Row_ID=@Row_ID ", KONT2, Islem)
                            Guncelle.CommandTimeout = 100000000
                            Guncelle.Parameters.AddWithValue("@FisNo", sayac)
                            Guncelle.Parameters.AddWithValue("@Row_ID", Trim(dataReader("Row_ID").ToString))
                            Guncelle.ExecuteNonQuery()
                            Guncelle.Parameters.Clear()
                            Guncelle.Dispose()

                        Else


                            ' The counter goes up whenever the voucher type or the old FisNo
                            ' differs from the previous row. For example, rows (Mahsup 7), (Mahsup
                            ' 7), (Mahsup 9), (Tahsil 9) starting at 1 get 1, 1, 2, 3. Rows that
                            ' belonged to one voucher stay together because the select sorts them
                            ' next to each other.
                            If OncekiFisTipi <> Trim(dataReader("FisTipi").ToString) Then
                                sayac += 1
                            Else
                                ' OncekiFisNo is a Double, so the trimmed text is converted to a
                                ' number before it is compared.
                                If OncekiFisNo <> Trim(dataReader("FisNo").ToString) Then
                                    sayac += 1
                                End If
                            End If

                            OncekiFisTipi = Trim(dataReader("FisTipi").ToString)
                            OncekiFisNo = Trim(dataReader("FisNo").ToString)
                            Dim Guncelle As SqlCommand = New SqlCommand("UPDATE [" & Sirket & "].[MuhasebeIslemleri] set FisNo=@FisNo where Row_ID=@Row_ID ", KONT2, Islem)
                            Guncelle.Parameters.AddWithValue("@FisNo", sayac)
                            Guncelle.Parameters.AddWithValue("@Row_ID", Trim(dataReader("Row_ID").ToString))
                            Guncelle.ExecuteNonQuery()
                            Guncelle.Parameters.Clear()
                            Guncelle.Dispose()
                        End If


                        sayi1 += 1
                    End While

                    ' All updates are committed together after the reader is exhausted.
                    Islem.Commit()
                    cmd.Dispose()
                    dataReader.Close()
                End Using
            End Using
        End If



        If Combo3.Text = "Her Güne Yeni Bir Fiş Numarası" Then
            ' This method filters by voucher type, so it refuses to run without one.
            If FISTIPI = "" Then
                MsgBox("Lütfen Fiştipi Seçiniz!", MsgBoxStyle.Critical, "Fiştipi Kontrolü")
                Combo2.Focus()
                Exit Sub
            End If
            ' Grouping by Tarih returns each date in the range once, in order.
            SORGU = "select Tarih from [" & Sirket & "].[MuhasebeIslemleri] where Tarih>=" & TARIHFORMATI(TARIH1) & " and Tarih<=" & TARIHFORMATI(TARIH2) & " " & FISTIPI & " group by Tarih ORDER BY Tarih"
            Using KONT As SqlConnection = New SqlConnection(CONNECTION)
                If KONT.State = ConnectionState.Closed Then
                    KONT.Open()
                End If
                Using KONT2 As SqlConnection = New SqlConnection(CONNECTION)
                    If KONT2.State = ConnectionState.Closed Then
                        KONT2.Open()
                    End If
                    Dim Islem As SqlTransaction = KONT2.BeginTransaction()
                    Dim cmd As SqlCommand = New SqlCommand(SORGU, KONT)
                    cmd.Parameters.AddWithValue("@FisTipi", Combo2.Text)
                    Dim dataReader As SqlDataReader = cmd.ExecuteReader()
                    ' Numbering here always restarts at 1 and ignores Text5.
                    Dim sayac As Double = 1

                    While dataReader.Read = True
                        ' Every row of the chosen type on that date gets the same number, so the
                        ' n-th distinct date gets FisNo n.
                        Dim Guncelle As SqlCommand = New SqlCommand("UPDATE [" & Sirket & "].[MuhasebeIslemleri] set FisNo=@FisNo where Tarih=@Tarih " & FISTIPI, KONT2, Islem)
                        Guncelle.Parameters.AddWithValue("@FisNo", sayac)
                        Guncelle.Parameters.AddWithValue("@FisTipi", Combo2.Text)
                        Guncelle.Parameters.AddWithValue("@Tarih", CDate(dataReader("Tarih").ToString))
                        Guncelle.ExecuteNonQuery()
                        Guncelle.Parameters.Clear()
                        Guncelle.Dispose()
                        sayac += 1
                    End While

                    Islem.Commit()
                    cmd.Dispose()
                    dataReader.Close()
                End Using
            End Using
        End If

        MsgBox("İşlem Tamamlanmıştır", MsgBoxStyle.Information)


    End Sub
    Private Function TARIHFORMATI(ByVal Tarih As Date) As String
        ' Style 103 reads the text as day.month.year, so day 5 and month 3 produce '5.3.yyyy'
        ' without zero padding.
        TARIHFORMATI = "CONVERT(DATETIME, '" & Tarih.Day & "." & Tarih.Month.ToString & "." & Tarih.Year & "', 103)"
    End Function

    ''' <summary>
    ''' This handler is empty; Combo2's value is only read when Button1 is clicked.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo2.SelectedIndexChanged

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub
End Class
