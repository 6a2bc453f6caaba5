''' <summary>
''' Transfers account balances from one company's ledger into another's as one opening or closing
''' voucher. On load, both combo boxes get the same company list from Sirketler, and Button1 takes
''' the first three characters of each selection as the source and target schema. It sums debits
''' minus credits per account in the source MuhasebeIslemleri and inserts one row per nonzero
''' account into the target. RadioButton1 picks an opening entry on the account's own side or a
''' closing entry on the opposite side, and MaskEdBox1 supplies the posting date. The form closes
''' after the last row is written.
''' </summary>
Public Class MHIDEVIR

    Private Sub MHIDEVIR_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim baglanti As New SqlClient.SqlConnection(CONNECTION)
        If baglanti.State = ConnectionState.Closed Then
            baglanti.Open()
        End If
        Dim komut As New SqlClient.SqlCommand("Select SirketKod,SirketAdi  from [dbo].[Sirketler]", baglanti)
        Dim reader As SqlClient.SqlDataReader = komut.ExecuteReader()
        While reader.Read()
            ' Each item is "code - name". Button1 later reads only the first three characters, so
            ' this relies on company codes being exactly three characters long.
            Combo3.Items.Add(reader("SirketKod").ToString & " - " & reader("SirketAdi").ToString)
            Combo2.Items.Add(reader("SirketKod").ToString & " - " & reader("SirketAdi").ToString)
        End While


        baglanti.Close()
        baglanti.Dispose()
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Both checks must pass before any SQL is built, because an empty prefix would produce an
        ' unusable schema name.
        If Combo3.Text = "" Then
            MsgBox("Lütfen Kaynak Şirket Seçiniz!", MsgBoxStyle.Critical, "Şirket Adı Kontrolü")
            Exit Sub
        End If
        If Combo2.Text = "" Then
            MsgBox("Lütfen İlgili Şirket Seçiniz!", MsgBoxStyle.Critical, "Şirket Adı Kontrolü")
            Exit Sub
        End If
        ' Doubling "]" escapes the prefix inside the square brackets it is placed in. Identifiers
        ' cannot be passed as parameters, so they are concatenated into the text. For example,
        ' "A01 - Alfa" yields A01.
        Dim vt1 As String = Microsoft.VisualBasic.Left(Combo3.Text, 3).Replace("]", "]]")
        Dim vt2 As String = Microsoft.VisualBasic.Left(Combo2.Text, 3).Replace("]", "]]")
        Dim Sorgu As String = ""
        If RadioButton1.Checked = True Then
            ' Opening variant: the balance is debit total minus credit total, and rows with
            ' FisTipi 'Kapanış' are excluded. This keeps earlier closing entries from cancelling
            ' the balance being carried. The WHERE clause repeats the same expression so that zero
            ' balances are dropped.
            Sorgu = "SELECT HesapKodu, HesapAdi,(SELECT isnull(SUM(Tutar), 0) From [" & vt1 & "].[MuhasebeIslemleri] WHERE [" & vt1 & "].[MuhasebeIslemleri].IslemTuru = 'Borç' AND [" & vt1 & "].[MuhasebeIslemleri].HesapKodu = D.HesapKodu and [" & vt1 & "].[MuhasebeIslemleri].FisTipi<>'Kapanış') - (SELECT isnull(SUM(Tutar), 0) From [" & vt1 & "].[MuhasebeIslemleri] WHERE [" & vt1 & "].[MuhasebeIslemleri].IslemTuru = 'Alacak' AND [" & vt1 & "].[MuhasebeIslemleri].HesapKodu = D.HesapKodu and [" & vt1 & "].[MuhasebeIslemleri].FisTipi<>'Kapanış') AS Bakiye " & _
" FROM [" & vt1 & "].[MuhasebeHesapKartlari] D " & _
" WHERE (SELECT isnull(SUM(Tutar), 0) From [" & vt1 & "].[MuhasebeIslemleri] WHERE [" & vt1 & "].[MuhasebeIslemleri].IslemTuru = 'Borç' AND [" & vt1 & "].[MuhasebeIslemleri].HesapKodu = D.HesapKodu and [" & vt1 & "].[MuhasebeIslemleri].FisTipi<>'Kapanış') - (SELECT isnull(SUM(Tutar), 0) From [" & vt1 & "].[MuhasebeIslemleri] WHERE [" & vt1 & "].[MuhasebeIslemleri].IslemTuru = 'Alacak' AND [" & vt1 & "].[MuhasebeIslemleri].HesapKodu = D.HesapKodu and [" & vt1 & "].[MuhasebeIslemleri].FisTipi<>'Kapanış')<>0 " & _
" GROUP BY  HesapKodu, HesapAdi,HesapKodu, HesapAdi"


        Else
            ' Closing variant: every transaction counts, so the balance is the account's full net
            ' position.
            Sorgu = "SELECT HesapKodu, HesapAdi,(SELECT isnull(SUM(Tutar), 0) From [" & vt1 & "].[MuhasebeIslemleri] WHERE [" & vt1 & "].[MuhasebeIslemleri].IslemTuru = 'Borç' AND [" & vt1 & "].[MuhasebeIslemleri].HesapKodu = D.HesapKodu) - (SELECT isnull(SUM(Tutar), 0) From [" & vt1 & "].[MuhasebeIslemleri] WHERE [" & vt1 & "].[MuhasebeIslemleri].IslemTuru = 'Alacak' AND [" & vt1 & "].[MuhasebeIslemleri].HesapKodu = D.HesapKodu) AS Bakiye " & _
" FROM [" & vt1 & "].[MuhasebeHesapKartlari] D " & _
" WHERE (SELECT isnull(SUM(Tutar), 0) From [" & vt1 & "].[MuhasebeIslemleri] WHERE [" & vt1 & "].[MuhasebeIslemleri].IslemTuru = 'Borç' AND [" & vt1 & "].[MuhasebeIslemleri].HesapKodu = D.HesapKodu) - (SELECT isnull(SUM(Tutar), 0) From [" & vt1 & "].[MuhasebeIslemleri] WHERE [" & vt1 & "].[MuhasebeIslemleri].IslemTuru = 'Alacak' AND [" & vt1 & "].[MuhasebeIslemleri].HesapKodu = D.HesapKodu)<>0 " & _
" GROUP BY  HesapKodu, HesapAdi,HesapKodu, HesapAdi"

        End If
        Dim baglanti As New SqlClient.SqlConnection(CONNECTION)
        If baglanti.State = ConnectionState.Closed Then
            baglanti.Open()
        End If
        ' A second connection is needed because the first stays busy with the open DataReader for
        ' the whole loop, and a connection normally cannot run another command while a reader is
        ' open on it.
        Dim baglanti1 As New SqlClient.SqlConnection(CONNECTION)
        If baglanti1.State = ConnectionState.Closed Then
            baglanti1.Open()
        End If

        Dim komut As New SqlClient.SqlCommand(Sorgu, baglanti)
        ' The value is in seconds. The correlated subqueries run per account, which can make the
        ' source query slow.
        komut.CommandTimeout = 1000000
        Dim reader As SqlClient.SqlDataReader = komut.ExecuteReader()

        Dim Bakiye As Double
        ' These numbers are computed once, before the loop, so every inserted row shares one FisNo
        ' and one MaddeNo. The SQL returns 0 when the target table is empty, which makes the first
        ' number 1.
        Dim FisNo As Double = ClassFunction.Tablodanbak("SELECT ISNULL(MAX(FisNo), 0) AS SonFisNo FROM [" & vt2 & "].[MuhasebeIslemleri]")
        FisNo = FisNo + 1
        Dim MaddeNo As Double = ClassFunction.Tablodanbak("SELECT ISNULL(MAX(MaddeNo), 0) AS SonMaddeNo FROM [" & vt2 & "].[MuhasebeIslemleri]")
        MaddeNo = MaddeNo + 1

        While reader.Read()
            ' The reader value is turned into text and then implicitly converted back to Double.
            Bakiye = reader("Bakiye").ToString
            Dim borcpara As Double = 0
            Dim alacakpara As Double = 0
            Dim IslemTuru As String = ""
            ' Zero cannot arrive here because the query filters it out, so the Else branch means a
            ' credit balance. For example, -250 becomes Alacak with alacakpara 250.
            If Bakiye > 0 Then
                IslemTuru = "Borç"
                borcpara = Math.Abs(Bakiye)
            Else
                IslemTuru = "Alacak"
                alacakpara = Math.Abs(Bakiye)
            End If
            ' Tutar always holds the positive amount; the side is carried by IslemTuru and by the
            ' debit and credit columns.
            Bakiye = Math.Abs(Bakiye)
            Dim komutx As SqlClient.SqlCommand = New SqlClient.SqlCommand("INSERT INTO [" & vt2 & "].[MuhasebeIslemleri]([HesapKodu], [HesapAdi], [Tarih], [FisNo], [MaddeNo], " & _
            "[VadeTarihi], [Aciklama], [IslemTuru], [FisTipi], [MasrafMerkeziKodu], [MasrafMerkeziAdi], [FisKodu], [Kod1], [Kod2], [Kod3], " & _
                "[EvrakTipi], [EvrakNo], [EvrakTarihi], [EvrakHesapKodu], [EvrakHesapAdi], [Miktar], [Tutar], [BorcTutar], [AlacakTutar], [DovizTL], " & _
                "[DovizCinsi], [DovizKuru], [DovizTutar], [DovizBorcTutar], [DovizAlacakTutar], [Ay], [Kaydeden], [KayitTarihi], [Degistiren], " & _
                "[DegisiklikTarihi], [IDHesapKodu]) " & _
                " VALUES(@HesapKodu, @HesapAdi, @Tarih, @FisNo, @MaddeNo, @VadeTarihi, @Aciklama, " & _
                "@IslemTuru, @FisTipi, @MasrafMerkeziKodu, @MasrafMerkeziAdi, @FisKodu, @Kod1, @Kod2, @Kod3, @EvrakTipi, @EvrakNo, @EvrakTarihi, " & _
                "@EvrakHesapKodu, @EvrakHesapAdi, @Miktar, @Tutar, @BorcTutar, @AlacakTutar, @DovizTL, @DovizCinsi, @DovizKuru, @DovizTutar, " & _
                "@DovizBorcTutar, @DovizAlacakTutar, @Ay, @Kaydeden, @KayitTarihi, @Degistiren, @DegisiklikTarihi, @IDHesapKodu)", baglanti1)

            komutx.Parameters.AddWithValue("@HesapKodu", Trim(reader("HesapKodu").ToString))
            komutx.Parameters.AddWithValue("@HesapAdi", Trim(reader("HesapAdi").ToString))
            komutx.Parameters.AddWithValue("@FisNo", FisNo)
            komutx.Parameters.AddWithValue("@MaddeNo", MaddeNo)
            komutx.Parameters.AddWithValue("@MasrafMerkeziKodu", " ")
            komutx.Parameters.AddWithValue("@MasrafMerkeziAdi", " ")
            komutx.Parameters.AddWithValue("@FisKodu", " ")
            komutx.Parameters.AddWithValue("@EvrakTipi", " ")
            komutx.Parameters.AddWithValue("@EvrakNo", " ")
            komutx.Parameters.AddWithValue("@EvrakTarihi", " ")
            komutx.Parameters.AddWithValue("@EvrakHesapKodu", " ")
            komutx.Parameters.AddWithValue("@EvrakHesapAdi", " ")
            komutx.Parameters.AddWithValue("@Tutar", Bakiye)
            komutx.Parameters.AddWithValue("@Miktar", 0)
            ' A closing entry swaps the columns so that it offsets the balance. For example, a
            ' balance of +100 is stored as AlacakTutar 100 and BorcTutar 0.
            If RadioButton1.Checked = True Then
                komutx.Parameters.AddWithValue("@BorcTutar", borcpara)
                komutx.Parameters.AddWithValue("@AlacakTutar", alacakpara)
            Else
                komutx.Parameters.AddWithValue("@AlacakTutar", borcpara)
                komutx.Parameters.AddWithValue("@BorcTutar", alacakpara)
            End If

            komutx.Parameters.AddWithValue("@DovizBorcTutar", 0)
            komutx.Parameters.AddWithValue("@DovizAlacakTutar", 0)
            komutx.Parameters.AddWithValue("@Aciklama", "Devir İşlemi")
            ' CDate parses the masked text with the current culture. VadeTarihi stores the same
            ' date as dd.MM.yyyy text instead.
            komutx.Parameters.AddWithValue("@Tarih", CDate(MaskEdBox1.Text))
            komutx.Parameters.AddWithValue("@VadeTarihi", CDate(MaskEdBox1.Text).ToString("dd.MM.yyyy"))
            If RadioButton1.Checked = True Then
                komutx.Parameters.AddWithValue("@FisTipi", "Açılış")
            Else
                komutx.Parameters.AddWithValue("@FisTipi", "Kapanış")
            End If
            ' The reversal matches the swap made for BorcTutar and AlacakTutar. IslemTuru is
            ' always either Borç or Alacak at this point, so exactly one of the two inner branches
            ' adds the parameter.
            If RadioButton1.Checked = True Then
                komutx.Parameters.AddWithValue("@IslemTuru", IslemTuru)
            Else
                If IslemTuru = "Borç" Then
                    komutx.Parameters.AddWithValue("@IslemTuru", "Alacak")
                End If
                If IslemTuru = "Alacak" Then
                    komutx.Parameters.AddWithValue("@IslemTuru", "Borç")
                End If
            End If

            komutx.Parameters.AddWithValue("@DovizTL", "TL")
            komutx.Parameters.AddWithValue("@DovizCinsi", " ")
            komutx.Parameters.AddWithValue("@DovizKuru", 0)
            komutx.Parameters.AddWithValue("@DovizTutar", 0)
            komutx.Parameters.AddWithValue("@Kod1", " ")
            komutx.Parameters.AddWithValue("@Kod2", " ")
            komutx.Parameters.AddWithValue("@Kod3", "0")
            ' The month is taken from the control's Value, while the dates come from its Text. The
            ' two are expected to agree.
            komutx.Parameters.AddWithValue("@Ay", MaskEdBox1.Value.Month)

            komutx.Parameters.AddWithValue("@Kaydeden", KULLANICI)
            ' Going through text drops the sub-second part of the current time.
            komutx.Parameters.AddWithValue("@KayitTarihi", CDate(Now.ToString))
            komutx.Parameters.AddWithValue("@Degistiren", KULLANICI)
            komutx.Parameters.AddWithValue("@DegisiklikTarihi", CDate(Now.ToString))
            ' IDHesapKodu is filled with the same trimmed account code as HesapKodu.
            komutx.Parameters.AddWithValue("@IDHesapKodu", Trim(reader("HesapKodu").ToString))

            komutx.ExecuteNonQuery()
            komutx.Parameters.Clear()
        End While
        ' The reader is closed before either connection is closed. After that, each connection is
        ' closed and disposed.
        komut.Dispose()
        reader.Close()
        baglanti.Close()
        baglanti.Dispose()
        baglanti1.Close()
        baglanti1.Dispose()

        ' Rows already inserted are not rolled back if a later insert fails, because no
        ' transaction wraps the loop.
        MsgBox("İşlem Tamamlanmıştır", MsgBoxStyle.Information)
        Me.Close()
    End Sub

    Private Sub Combo2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles Combo2.SelectedIndexChanged

    End Sub
End Class
