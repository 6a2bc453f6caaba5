' Merges duplicate accounting-entry rows in the MuhasebeIslemleri table of a company the user
' picks. On load, Combo1 is filled with "code - name" entries from dbo.Sirketler. On the button
' click, the first three characters of the selected entry become the schema name. The handler then
' trims some descriptions, copies grouped rows with summed amounts into a rebuilt
' dbo.MuhasebeIslemleriTemp, empties the company table and refills it from the temp table. Every
' write goes through ClassFunction.TablodaInsertDeleteUpdate with the same transaction, and the
' transaction is committed only after the last step.
Imports System.Data.SqlClient
Public Class FISBIRLESTIRME

    Private Sub FISBIRLESTIRME_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CONN As New SqlConnection(CONNECTION)
        If CONN.State = ConnectionState.Closed Then CONN.Open()
        ' Each company becomes one "SirketKod - SirketAdi" item. Button1_Click takes the first
        ' three characters of that text as the schema, so an entry "K01 - Name" targets
        ' [K01].MuhasebeIslemleri.
        Dim CMD As New SqlCommand("Select SirketKod,SirketAdi  from [dbo].[Sirketler]", CONN)

        Dim drr As SqlDataReader = CMD.ExecuteReader
        While drr.Read
            Combo1.Items.Add(drr.Item("SirketKod").ToString & " - " & drr.Item("SirketAdi").ToString)
        End While
        ' The reader is not closed on its own; closing the connection ends it.
        CONN.Close()
        CONN.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Only an empty text is rejected, so any typed text is accepted and its first three
        ' characters are used as a schema name.
        If Combo1.Text = "" Then
            MsgBox("Lütfen Kaynak Şirket Seçiniz!", MsgBoxStyle.Critical, "Şirket Adı Kontrolü")
        Else
            ' One transaction holds every step, so a failing step leaves the company's rows as they were.
            Using Baglanti As New SqlConnection(CONNECTION)
                Baglanti.Open()
                ' Islem is passed to every statement below, so they all run inside this one
                ' transaction.
                Dim Islem As SqlTransaction = Baglanti.BeginTransaction()
                ' Doubling "]" keeps the schema text inside its brackets. Only rows whose
                ' characters 8-11 are "Brd." are changed, and they are cut to their first 11
                ' characters. For example, "1234567Brd. note" becomes "1234567Brd.". Rows that
                ' differ only after "Brd." then fall into one group at the insert below.
                ClassFunction.TablodaInsertDeleteUpdate("update [" & Replace(Strings.Left(Combo1.Text, 3), "]", "]]") & "].MuhasebeIslemleri set Aciklama=left(Aciklama,11) where HesapKodu like '101%' and SUBSTRING(Aciklama,8,4)='Brd.'", Islem)
                ' This is the same trim as the line above, applied to accounts starting with 121
                ' instead of 101.
                ClassFunction.TablodaInsertDeleteUpdate("update [" & Replace(Strings.Left(Combo1.Text, 3), "]", "]]") & "].MuhasebeIslemleri set Aciklama=left(Aciklama,11) where HesapKodu like '121%' and SUBSTRING(Aciklama,8,4)='Brd.'", Islem)
                ' The temp table is dropped and recreated on every run, so its Row_ID identity
                ' restarts at 1 and its columns match the insert below.
                ClassFunction.TablodaInsertDeleteUpdate("if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[MuhasebeIslemleriTemp]') and OBJECTPROPERTY(id, N'IsUserTable') = 1) drop table [dbo].[MuhasebeIslemleriTemp] CREATE TABLE [dbo].[MuhasebeIslemleriTemp] ([HesapKodu] [char] (20) COLLATE Turkish_CI_AS NOT NULL ,[HesapAdi] [char] (50) COLLATE Turkish_CI_AS NULL ,[Tarih] [datetime] NULL ,[FisNo] [money] NOT NULL ,[MaddeNo] [money] NOT NULL ,[VadeTarihi] [char] (10) COLLATE Turkish_CI_AS NULL ,[Aciklama] [char] (100) COLLATE Turkish_CI_AS NULL ,[IslemTuru] [char] (6) COLLATE Turkish_CI_AS NULL ,[FisTipi] [char] (10) COLLATE Turkish_CI_AS NULL ,[MasrafMerkeziKodu] [char] (20) COLLATE Turkish_CI_AS NULL ,[MasrafMerkeziAdi] [char] (50) COLLATE Turkish_CI_AS NULL ,[FisKodu] [char] (20) COLLATE Turkish_CI_AS NULL ,[Kod1] [char] (20) COLLATE Turkish_CI_AS NULL ,[Kod2] [char] (20) COLLATE Turkish_CI_AS NULL ,[Kod3] [char] (20) COLLATE Turkish_CI_AS NULL ,[EvrakTipi] [char] (50) COLLATE Turkish_CI_AS NULL ,[EvrakNo] [char] (10) COLLATE Turkish_CI_AS NULL ,[EvrakTarihi] [char] (10) COLLATE Turkish_CI_AS NULL ,[EvrakHesapKodu] [char] (20) COLLATE Turkish_CI_AS NULL ,[EvrakHesapAdi] [char] (50) COLLATE Turkish_CI_AS NULL ,[Miktar] [money] NULL ,[Tutar] [money] NULL ,[BorcTutar] [money] NULL ,[AlacakTutar] [money] NULL ,[DovizTL] [char] (5) COLLATE Turkish_CI_AS NULL ,[DovizCinsi] [char] (20) COLLATE Turkish_CI_AS NULL ,[DovizKuru] [money] NULL ,[DovizTutar] [money] NULL ,[DovizBorcTutar] [money] NULL ,[DovizAlacakTutar] [money] NULL ,[Ay] [char] (10) COLLATE Turkish_CI_AS NULL ,[Kaydeden] [char] (20) COLLATE Turkish_CI_AS NULL ,[KayitTarihi] [datetime] NULL ,[Degistiren] [char] (20) COLLATE Turkish_CI_AS NULL ,[DegisiklikTarihi] [datetime] NULL ,[IDHesapKodu] [char] (20) COLLATE Turkish_CI_AS NULL ,[Row_ID] [numeric](18, 0) IDENTITY (1, 1) NOT NULL ) ON [PRIMARY]", Islem)
                ' Rows that match on every listed column collapse into one row. The amount columns
                ' are summed and VadeTarihi takes its smallest value. For example, two otherwise
                ' equal rows with Tutar 100 and 50 give one row with Tutar 150. ORDER BY with
                ' MIN(Row_ID) makes the new Row_ID values follow date, then slip number, then the
                ' earliest original row.
                ClassFunction.TablodaInsertDeleteUpdate("INSERT INTO [dbo].MuhasebeIslemleriTemp ([HesapKodu], [HesapAdi], [Tarih], [FisNo], [MaddeNo], [VadeTarihi], [Aciklama], [IslemTuru], [FisTipi], [MasrafMerkeziKodu], [MasrafMerkeziAdi], [FisKodu], [Kod1], [Kod2], [Kod3], [EvrakTipi], [EvrakNo], [EvrakTarihi], [EvrakHesapKodu], [EvrakHesapAdi], [Miktar], [Tutar], [BorcTutar], [AlacakTutar], [DovizTL], [DovizCinsi], [DovizKuru], [DovizTutar], [DovizBorcTutar], [DovizAlacakTutar], [Ay], [Kaydeden], [KayitTarihi], [Degistiren], [DegisiklikTarihi], [IDHesapKodu]) SELECT HesapKodu, HesapAdi, Tarih, FisNo, MaddeNo, min(VadeTarihi), Aciklama, IslemTuru, FisTipi, MasrafMerkeziKodu, MasrafMerkeziAdi, FisKodu, Kod1, Kod2, Kod3, EvrakTipi, EvrakNo, EvrakTarihi, EvrakHesapKodu, EvrakHesapAdi, SUM(Miktar) AS Miktar, SUM(Tutar) AS Tutar, SUM(BorcTutar) AS BorcTutar, SUM(AlacakTutar) AS AlacakTutar, DovizTL, DovizCinsi, DovizKuru, SUM(DovizTutar) AS DovizTutar, SUM(DovizBorcTutar) AS DovizBorcTutar, SUM(DovizAlacakTutar) AS DovizAlacakTutar, Ay, Kaydeden, KayitTarihi, Degistiren, DegisiklikTarihi, IDHesapKodu FROM [" & Replace(Strings.Left(Combo1.Text, 3), "]", "]]") & "].MuhasebeIslemleri GROUP BY HesapKodu, HesapAdi, Tarih, FisNo, MaddeNo, Aciklama, IslemTuru, FisTipi, MasrafMerkeziKodu, MasrafMerkeziAdi, FisKodu, Kod1, Kod2, Kod3, EvrakTipi, EvrakNo, EvrakTarihi, EvrakHesapKodu, EvrakHesapAdi, DovizTL, DovizCinsi, DovizKuru, Ay, Kaydeden, KayitTarihi, Degistiren, DegisiklikTarihi, IDHesapKodu ORDER BY Tarih, FisNo, MIN(Row_ID) ", Islem)
                ' Every row of the company table is removed, with no filter, before the merged
                ' rows are copied back.
                ClassFunction.TablodaInsertDeleteUpdate("Delete from [" & Replace(Strings.Left(Combo1.Text, 3), "]", "]]") & "].MuhasebeIslemleri ", Islem)
                ' Row_ID is not copied, so the original row identifiers are not carried over.
                ClassFunction.TablodaInsertDeleteUpdate("INSERT INTO [" & Replace(Strings.Left(Combo1.Text, 3), "]", "]]") & "].MuhasebeIslemleri ([HesapKodu], [HesapAdi], [Tarih], [FisNo], [MaddeNo], [VadeTarihi], [Aciklama], [IslemTuru], [FisTipi], [MasrafMerkeziKodu], [MasrafMerkeziAdi], [FisKodu], [Kod1], [Kod2], [Kod3], [EvrakTipi], [EvrakNo], [EvrakTarihi], [EvrakHesapKodu], [EvrakHesapAdi], [Miktar], [Tutar], [BorcTutar], [AlacakTutar], [DovizTL], [DovizCinsi], [DovizKuru], [DovizTutar], [DovizBorcTutar], [DovizAlacakTutar], [Ay], [Kaydeden], [KayitTarihi], [Degistiren], [DegisiklikTarihi], [IDHesapKodu]) SELECT [HesapKodu], [HesapAdi], [Tarih], [FisNo], [MaddeNo], [VadeTarihi], [Aciklama], [IslemTuru], [FisTipi], [MasrafMerkeziKodu], [MasrafMerkeziAdi], [FisKodu], [Kod1], [Kod2], [Kod3], [EvrakTipi], [EvrakNo], [EvrakTarihi], [EvrakHesapKodu], [EvrakHesapAdi], [Miktar], [Tutar], [BorcTutar], [AlacakTutar], [DovizTL], [DovizCinsi], [DovizKuru], [DovizTutar], [DovizBorcTutar], [DovizAlacakTutar], [Ay], [Kaydeden], [KayitTarihi], [Degistiren], [DegisiklikTarihi], [IDHesapKodu] FROM [dbo].MuhasebeIslemleriTemp ", Islem)
                ' The temp table is emptied but kept. The next run drops it at the recreate step.
                ClassFunction.TablodaInsertDeleteUpdate("Delete from [dbo].MuhasebeIslemleriTemp ", Islem)
                Islem.Commit()
            End Using
            ' This message is shown only after the commit, once the connection has been disposed.
            MsgBox("İşlem Tamamlanmıştır", MsgBoxStyle.Information)
            Me.Close()
        End If

    End Sub

    Private Sub Combo2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
