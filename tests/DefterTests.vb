''' <summary>
''' Drives the voucher-merge and balance-transfer windows against companies made for each test, then
''' checks the rows left in their entry tables. Each test fills data with SirketEkle, Fis and
''' Calistir, sets the window's combos and fields, and clicks its button through Kullanici.Yap. It
''' then compares the returned message texts, and the rows read back with Fisler or Deger.
''' </summary>
Public Class DefterTests
    Public Sub FisBirlestirmeYalnizTutariFarkliSatirlariToplar()
        SirketEkle("H01", "Birleşen")
        SirketEkle("H02", "Dokunulmayan")
        Fis("H01", "600", "2026-03-01", 1, "Satış", "Alacak", "Mahsup", 100)
        Fis("H01", "600", "2026-03-01", 1, "Satış", "Alacak", "Mahsup", 50)
        Fis("H01", "600", "2026-03-01", 1, "Başka Satış", "Alacak", "Mahsup", 70)
        Fis("H01", "101", "2026-03-01", 1, "Banka 1Brd.001", "Borç", "Mahsup", 10)
        Fis("H01", "101", "2026-03-01", 1, "Banka 1Brd.002", "Borç", "Mahsup", 20)
        Fis("H01", "121", "2026-03-01", 1, "Senet 4Brd.XY", "Borç", "Mahsup", 5)
        Fis("H01", "320", "2026-03-01", 1, "Satıcı 1Brd.001", "Borç", "Mahsup", 7)
        Fis("H02", "600", "2026-03-01", 1, "Satış", "Alacak", "Mahsup", 100)
        Fis("H02", "600", "2026-03-01", 1, "Satış", "Alacak", "Mahsup", 50)
        Formlar.FISBIRLESTIRME.Show()
        SirketSec(Formlar.FISBIRLESTIRME.Combo1, "H01")
        Assert.Equal({"İşlem Tamamlanmıştır"}, Kullanici.Yap(AddressOf Formlar.FISBIRLESTIRME.Button1.PerformClick))
        ' Rows merge when account, text, side and type match: 600 Satış 100 + 50 gives 150, while
        ' Başka Satış 70 stays apart. Under 101 the texts are cut after 1Brd., so 10 + 20 gives
        ' 30, and 121's lone row is cut to Senet 4Brd.; 320 keeps its full text. H02 stays as it
        ' was.
        Assert.Equal({"101 Banka 1Brd. Borç 30", "121 Senet 4Brd. Borç 5", "320 Satıcı 1Brd.001 Borç 7", "600 Başka Satış Alacak 70", "600 Satış Alacak 150"}, Fisler("H01"))
        Assert.Equal({"600 Satış Alacak 100", "600 Satış Alacak 50"}, Fisler("H02"))
    End Sub

    Public Sub FisBirlestirmeHatadaSatirlariSilmez()
        SirketEkle("H03", "Sınırlı")
        Fis("H03", "600", "2026-03-01", 1, "Satış", "Alacak", "Mahsup", 100)
        Fis("H03", "600", "2026-03-01", 1, "Satış", "Alacak", "Mahsup", 50)
        ' The merged 150 would break this check, so the button must fail and both original rows
        ' must still be there; no deletion may survive the failed insert.
        Calistir("alter table [H03].[MuhasebeIslemleri] add constraint TutarSiniri check (Tutar < 150)")
        Formlar.FISBIRLESTIRME.Show()
        SirketSec(Formlar.FISBIRLESTIRME.Combo1, "H03")
        Basarisiz(Sub() Kullanici.Yap(AddressOf Formlar.FISBIRLESTIRME.Button1.PerformClick))
        Assert.Equal({"600 Satış Alacak 100", "600 Satış Alacak 50"}, Fisler("H03"))
    End Sub

    Public Sub FisBirlestirmeSirketSecilmedenReddedilir()
        Formlar.FISBIRLESTIRME.Show()
        Assert.Equal({"Lütfen Kaynak Şirket Seçiniz!"}, Kullanici.Yap(AddressOf Formlar.FISBIRLESTIRME.Button1.PerformClick))
    End Sub

    Private Sub DevirVerisi(kaynak As String, hedef As String)
        SirketEkle(kaynak, "Kaynak")
        SirketEkle(hedef, "Hedef")
        For Each Hesap In {"100", "320", "600"}
            Calistir($"insert into [{kaynak}].[MuhasebeHesapKartlari] ([HesapKodu], [HesapAdi]) values ('{Hesap}', 'Hesap {Hesap}')")
        Next
        Fis(kaynak, "100", "2026-01-10", 1, "Giriş", "Borç", "Mahsup", 1000)
        Fis(kaynak, "100", "2026-01-11", 2, "Çıkış", "Alacak", "Mahsup", 1250)
        Fis(kaynak, "320", "2026-01-12", 3, "Alım", "Borç", "Mahsup", 400)
        ' This Kapanış-type row on account 320 is what tells the two transfer kinds apart.
        Fis(kaynak, "320", "2026-12-31", 4, "Kapanış", "Alacak", "Kapanış", 400)
        Fis(kaynak, "600", "2026-01-13", 5, "Gelir", "Borç", "Mahsup", 50)
        Fis(kaynak, "600", "2026-01-14", 6, "Gider", "Alacak", "Mahsup", 50)
        Fis(hedef, "999", "2026-01-01", 41, "Önceki", "Borç", "Mahsup", 1)
        ' The target already holds FisNo 41 and MaddeNo 7, so the transferred rows are expected
        ' with 42 and 8.
        Calistir($"update [{hedef}].[MuhasebeIslemleri] set MaddeNo = 7")
    End Sub

    Private Function Devret(kaynak As String, hedef As String, acilis As Boolean) As List(Of String)
        Dim Pencere = Formlar.MHIDEVIR
        Pencere.Show()
        SirketSec(Pencere.Combo3, kaynak)
        SirketSec(Pencere.Combo2, hedef)
        Pencere.MaskEdBox1.Value = New Date(2026, 3, 5)
        If acilis Then Pencere.RadioButton1.Checked = True Else Pencere.RadioButton2.Checked = True
        Return Kullanici.Yap(AddressOf Pencere.Button1.PerformClick)
    End Function

    Private Const DevirSutunlari = "HesapKodu, IslemTuru, Tutar, BorcTutar, AlacakTutar, FisTipi, FisNo, MaddeNo, Tarih, VadeTarihi, Kaydeden"

    Public Sub DevirAcilisBakiyeleriHedefeYazar()
        DevirVerisi("I01", "I02")
        Assert.Equal({"İşlem Tamamlanmıştır"}, Devret("I01", "I02", True))
        Dim Tarih = New Date(2026, 3, 5).ToString()
        ' Opening: account 100 nets 1000 Borç against 1250 Alacak to 250 Alacak. Account 320
        ' leaves out its Kapanış row and shows 400 Borç, and 600 nets to zero and is not written.
        ' The target's 999 row is untouched, with an empty due date and recorder.
        Assert.Equal({$"100 Alacak 250 0 250 Açılış 42 8 {Tarih} 05.03.2026 ADMIN", $"320 Borç 400 400 0 Açılış 42 8 {Tarih} 05.03.2026 ADMIN", $"999 Borç 1 1 0 Mahsup 41 7 {New Date(2026, 1, 1)}  "},
                     Fisler("I02", DevirSutunlari))
    End Sub

    Public Sub DevirKapanisTarafiCevirirVeHerSatiriSayar()
        DevirVerisi("J01", "J02")
        Devret("J01", "J02", False)
        Dim Tarih = New Date(2026, 3, 5).ToString()
        ' Closing counts every row and turns the side over: 100's 250 Alacak becomes 250 Borç.
        ' Account 320, with its Kapanış row included, nets to zero and is dropped.
        Assert.Equal({$"100 Borç 250 250 0 Kapanış 42 8 {Tarih} 05.03.2026 ADMIN", $"999 Borç 1 1 0 Mahsup 41 7 {New Date(2026, 1, 1)}  "}, Fisler("J02", DevirSutunlari))
    End Sub

    Public Sub DevirSirketSecilmedenReddedilir()
        SirketEkle("K01", "Tek")
        Formlar.MHIDEVIR.Show()
        Assert.Equal({"Lütfen Kaynak Şirket Seçiniz!"}, Kullanici.Yap(AddressOf Formlar.MHIDEVIR.Button1.PerformClick))
        SirketSec(Formlar.MHIDEVIR.Combo3, "K01")
        Assert.Equal({"Lütfen İlgili Şirket Seçiniz!"}, Kullanici.Yap(AddressOf Formlar.MHIDEVIR.Button1.PerformClick))
        Assert.Equal("0", Deger("select count(*) from [K01].[MuhasebeIslemleri]"))
    End Sub
End Class
