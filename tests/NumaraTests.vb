''' <summary>
''' Drives the windows that rearrange evrak and voucher numbers. Rows are seeded with plain SQL
''' through Calistir, Isletme and Fis. Each test then picks a company with SirketSec and sets the
''' other choices on the window's default instance. It clicks Button1 through Kullanici.Yap,
''' compares the messages that call returns, and reads the stored numbers back with Sutun. Three
''' kinds of case recur: renumbering within a type and date range, validation messages that stop the
''' job before any write, and a check constraint that makes one update fail, after which every
''' number must be unchanged.
''' </summary>
Public Class NumaraTests
    ''' <summary>A column of a company table, in row order.</summary>
    Private Function Sutun(kod As String, tablo As String, ad As String, Optional kosul As String = "1 = 1") As String
        ' Rows come back in Row_ID order and are joined with spaces, so rows holding 12, 5, 9, 5
        ' read "12 5 9 5". The default condition 1 = 1 takes every row.
        Return String.Join(" ", Satirlar($"select {ad} from [{kod}].[{tablo}] where {kosul} order by Row_ID"))
    End Function

    Public Sub CekSenetNumaralariHerEvrakTipindeBirdenDizilir()
        SirketEkle("Q01", "Evraklı")
        Dim Tablolar = {"AlinanCekler", "VerilenCekler", "AlinanSenetler", "VerilenSenetler"}
        For Each Tablo In Tablolar
            Dim Sira = 0
            For Each No In {12, 5, 9, 5}
                Sira += 1
                ' Cheque tables carry IDCek and note tables carry IDSenet; Sira gives the four
                ' rows IDs 1 to 4.
                Calistir($"insert into [Q01].[{Tablo}] ([EvrakNo], [VadeTarihi], [ID{If(Tablo.EndsWith("Cekler"), "Cek", "Senet")}]) values ({No}, '2026-04-01', {Sira})")
            Next
        Next
        Formlar.CEKSENETNODUZENLEME.Show()
        For i = 0 To 3
            ' Index i picks the type stored in Tablolar(i). After each pass, tables 0 to i hold
            ' renumbered values and the rest still hold the seed.
            Formlar.CEKSENETNODUZENLEME.Combo3.SelectedIndex = i
            SirketSec(Formlar.CEKSENETNODUZENLEME.Combo1, "Q01")
            Assert.Equal({"İşlem Tamamlanmıştır"}, Kullanici.Yap(AddressOf Formlar.CEKSENETNODUZENLEME.Button1.PerformClick))
            For j = 0 To 3
                ' Each old number is replaced by its rank, and equal numbers share a rank: 5
                ' becomes 1, 9 becomes 2 and 12 becomes 3, so "12 5 9 5" reads "3 1 2 1".
                Assert.Equal(If(j <= i, "3 1 2 1", "12 5 9 5"), Sutun("Q01", Tablolar(j), "EvrakNo"))
            Next
        Next
    End Sub

    Public Sub CekSenetHatadaNumaralariKaristirmaz()
        SirketEkle("Q03", "Sınırlı")
        For Each No In {12, 5, 9}
            Calistir($"insert into [Q03].[AlinanCekler] ([EvrakNo], [VadeTarihi], [IDCek]) values ({No}, '2026-04-01', 1)")
        Next
        ' Renumbering would turn 12, 5, 9 into 3, 1, 2, so forbidding 2 makes one update raise a
        ' SqlException.
        Calistir("alter table [Q03].[AlinanCekler] add constraint EvrakSiniri check (EvrakNo <> 2)")
        Formlar.CEKSENETNODUZENLEME.Show()
        Formlar.CEKSENETNODUZENLEME.Combo3.SelectedIndex = 0
        SirketSec(Formlar.CEKSENETNODUZENLEME.Combo1, "Q03")
        Basarisiz(Sub() Kullanici.Yap(AddressOf Formlar.CEKSENETNODUZENLEME.Button1.PerformClick))
        ' Even 5, whose new value 1 is allowed, keeps its old number, so the whole job is undone
        ' when one row fails.
        Assert.Equal("12 5 9", Sutun("Q03", "AlinanCekler", "EvrakNo"))
    End Sub

    Public Sub CekSenetTipVeSirketSecilmedenReddedilir()
        SirketEkle("Q02", "Seçilmeyen")
        Formlar.CEKSENETNODUZENLEME.Show()
        ' The type is checked before the company.
        Assert.Equal({"Lütfen Evrak Tipi Seçiniz!"}, Kullanici.Yap(AddressOf Formlar.CEKSENETNODUZENLEME.Button1.PerformClick))
        Formlar.CEKSENETNODUZENLEME.Combo3.SelectedIndex = 0
        Assert.Equal({"Lütfen Şirket Seçiniz!"}, Kullanici.Yap(AddressOf Formlar.CEKSENETNODUZENLEME.Button1.PerformClick))
    End Sub

    Private Sub Isletme(kod As String, tipi As String, tarih As String, evrakNo As Integer)
        ' Only the date, evrak number and type differ between rows; the date fills both Tarih and
        ' VadeTarihi.
        Calistir($"insert into [{kod}].[MuhasebeIsletme] ([BordroNo], [Tarih], [EvrakNo], [VadeTarihi], [IsletmeKodu], [Miktar], [HizmetTutar], [Tutar], [KdvOran], [Kdv], [Toplam], [Iade], [IslemTipi]) " &
                 $"values ('B1', '{tarih}', {evrakNo}, '{tarih}', '600', 1, 0, 10, 20, 2, 12, 0, '{tipi}')")
    End Sub

    Private Function IsletmeDuzenle(kod As String, tipi As String, baslangic As String) As List(Of String)
        Dim Pencere = Formlar.ISLETMEKAYITNODUZENLEME
        Pencere.Show()
        If kod <> "" Then SirketSec(Pencere.Combo1, kod)
        If tipi <> "" Then Pencere.OzelCombobox1.SelectedItem = tipi
        Pencere.MaskEdBox1.Value = New Date(2026, 1, 1)
        Pencere.Text5.Text = baslangic
        Dim Mesajlar = Kullanici.Yap(AddressOf Pencere.Button1.PerformClick)
        Pencere.Close()
        Return Mesajlar
    End Function

    Public Sub IsletmeEvrakNumaralariBaslangictanDizilir()
        SirketEkle("R01", "İşletme")
        Isletme("R01", "Satış", "2026-01-05", 9)
        Isletme("R01", "Satış", "2026-01-02", 7)
        Isletme("R01", "Alım", "2026-01-03", 7)
        Isletme("R01", "Satış", "2026-01-02", 7)
        Isletme("R01", "Satış", "2025-12-31", 3)
        Assert.Equal({"İşlem Tamamlanmıştır"}, IsletmeDuzenle("R01", "Satış", "100"))
        ' With start 100 from 2026-01-01, the two Satış rows of 2026-01-02 (both old 7) get 100,
        ' the 2026-01-05 row gets 101, and the 2025-12-31 row keeps 3.
        Assert.Equal("101 100 100 3", Sutun("R01", "MuhasebeIsletme", "EvrakNo", "IslemTipi = 'Satış'"))
        ' The Alım row is in range and also holds 7, yet it is left alone while Satış is chosen.
        Assert.Equal("7", Sutun("R01", "MuhasebeIsletme", "EvrakNo", "IslemTipi = 'Alım'"))
        IsletmeDuzenle("R01", "Alım", "")
        ' An empty start box numbers from 1.
        Assert.Equal("1", Sutun("R01", "MuhasebeIsletme", "EvrakNo", "IslemTipi = 'Alım'"))
        ' The start number box keeps digits alone, whatever is put in it.
        IsletmeDuzenle("R01", "Alım", "5x")
        Assert.Equal("5", Sutun("R01", "MuhasebeIsletme", "EvrakNo", "IslemTipi = 'Alım'"))
    End Sub

    Public Sub IsletmeSirketVeTipSecilmedenReddedilir()
        SirketEkle("R02", "Seçilmeyen")
        Isletme("R02", "Satış", "2026-01-02", 7)
        ' The company is checked before the type, and neither rejection changes the stored 7.
        Assert.Equal({"Lütfen Şirket Seçiniz!"}, IsletmeDuzenle("", "Satış", "5"))
        Assert.Equal({"Lütfen İşlem Tipi Seçiniz!"}, IsletmeDuzenle("R02", "", "5"))
        Assert.Equal("7", Sutun("R02", "MuhasebeIsletme", "EvrakNo"))
    End Sub

    Private Function FisNoDuzenle(kod As String, yontem As Integer, fisTipi As String, baslangic As String) As List(Of String)
        Dim Pencere = Formlar.MUHFISNODUZENLEME
        Pencere.Show()
        SirketSec(Pencere.Combo1, kod)
        ' yontem is the Combo3 index. The tests show that 0 gives each voucher in the range a new
        ' number and 1 restarts the count each day.
        Pencere.Combo3.SelectedIndex = yontem
        If fisTipi <> "" Then Pencere.Combo2.SelectedItem = fisTipi
        Pencere.MaskEdBox1.Value = New Date(2026, 3, 1)
        Pencere.MaskEdBox2.Value = New Date(2026, 3, 31)
        Pencere.Text5.Text = baslangic
        Dim Mesajlar = Kullanici.Yap(AddressOf Pencere.Button1.PerformClick)
        Pencere.Close()
        Return Mesajlar
    End Function

    Public Sub FisNoHerFiseAraliktaVeTipteYeniNumaraVerir()
        SirketEkle("S01", "Fişli")
        Fis("S01", "100", "2026-03-02", 7, "a", "Borç", "Mahsup", 1)
        Fis("S01", "320", "2026-03-02", 7, "b", "Alacak", "Mahsup", 1)
        Fis("S01", "100", "2026-03-03", 9, "c", "Borç", "Mahsup", 1)
        Fis("S01", "100", "2026-03-02", 8, "d", "Borç", "Tahsil", 1)
        Fis("S01", "100", "2026-04-01", 9, "e", "Borç", "Mahsup", 1)
        Assert.Equal({"İşlem Tamamlanmıştır"}, FisNoDuzenle("S01", 0, "Mahsup", "1"))
        ' Both lines of voucher 7 (accounts 100 and 320) get 1 and voucher 9 of 03-03 gets 2. The
        ' Tahsil line keeps 8, and the April line, outside March, keeps 9.
        Assert.Equal("1 1 2 8 9", Sutun("S01", "MuhasebeIslemleri", "FisNo"))
    End Sub

    Public Sub FisNoHatadaNumaralariKorurVeBasariDemez()
        SirketEkle("S03", "Sınırlı")
        Fis("S03", "100", "2026-03-02", 7, "a", "Borç", "Mahsup", 1)
        Fis("S03", "100", "2026-03-03", 9, "b", "Borç", "Mahsup", 1)
        Calistir("alter table [S03].[MuhasebeIslemleri] add constraint FisSiniri check (FisNo <> 2)")
        Basarisiz(Sub() FisNoDuzenle("S03", 0, "Mahsup", "1"))
        ' Voucher 7 would have become the allowed 1, yet it stays 7. Basarisiz also proves that
        ' the click ended in a SqlException, not a success message.
        Assert.Equal("7 9", Sutun("S03", "MuhasebeIslemleri", "FisNo"))
    End Sub

    Public Sub FisNoHerGuneYeniNumaraVerirFisTipsizReddedilir()
        SirketEkle("S02", "Günlük")
        For Each Gun In {4, 1, 3, 1}
            Fis("S02", "100", $"2026-03-0{Gun}", 50 + Gun, "a", "Borç", "Mahsup", 1)
        Next
        Fis("S02", "100", "2026-03-01", 60, "b", "Borç", "Tahsil", 1)
        ' Method 1 needs a voucher type; without one nothing is renumbered.
        Assert.Equal({"Lütfen Fiştipi Seçiniz!"}, FisNoDuzenle("S02", 1, "", ""))
        Assert.Equal("54 51 53 51 60", Sutun("S02", "MuhasebeIslemleri", "FisNo"))
        Assert.Equal({"İşlem Tamamlanmıştır"}, FisNoDuzenle("S02", 1, "Mahsup", ""))
        ' Day 1 lines get 1, day 3 gets 2 and day 4 gets 3; the Tahsil line of day 1 keeps 60.
        Assert.Equal("3 1 2 1 60", Sutun("S02", "MuhasebeIslemleri", "FisNo"))
    End Sub
End Class
