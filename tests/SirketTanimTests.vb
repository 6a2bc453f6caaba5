''' <summary>
''' Checks the company definitions window. Choosing a company loads its approval date and two flags.
''' Button1, once confirmed with "Yes", writes the date and the flags to dbo.TANIMLAR and a state to
''' dbo.Sirketler. The tests reopen the window to see the stored values come back. They also check
''' that a failing write leaves both tables as they were, and that no company chosen means nothing
''' is written.
''' </summary>
Public Class SirketTanimTests
    Public Sub KaydetTanimlariYazarVeSecinceGeriGetirir()
        SirketEkle("G01", "Tanımlı")
        Dim Pencere = Formlar.SIRKETTANIM
        Pencere.Show()
        Pencere.Combo1.SelectedItem = "G01 - Tanımlı"
        ' A new company shows 01.01.1900 with both boxes checked.
        Assert.Equal("01.01.1900 True True", Pencere.DateTimePicker1.Value.ToString("dd.MM.yyyy") & " " & Pencere.CheckBox1.Checked & " " & Pencere.CheckBox2.Checked)
        Pencere.DateTimePicker1.Value = New Date(2026, 3, 5)
        Pencere.CheckBox1.Checked = False
        Pencere.CheckBox2.Checked = False
        Assert.Equal({"Şirket Tanımları Değişecek. Onaylıyormusunuz?"}, Kullanici.Yap(AddressOf Pencere.Button1.PerformClick, "Yes"))
        Assert.Equal(New Date(2026, 3, 5).ToShortDateString(), Deger("select Tanim from dbo.TANIMLAR where TanimTuru = 'Onay Tarihi' and SirketKod = 'G01'"))
        Assert.Equal("Pasif", Deger("select Tanim from dbo.TANIMLAR where TanimTuru = 'AktifPasif' and SirketKod = 'G01'"))
        ' With both boxes unchecked, TANIMLAR gets Pasif and Sirketler.Durumu gets Gizli.
        Assert.Equal("Gizli", Deger("select Durumu from dbo.Sirketler where SirketKod = 'G01'"))
        Pencere.Close()
        ' Clearing the default instance makes the next window read its values from the database
        ' instead of keeping the edited controls.
        Formlar.SIRKETTANIM = Nothing
        Pencere = Formlar.SIRKETTANIM
        Pencere.Show()
        Pencere.Combo1.SelectedItem = "G01 - Tanımlı"
        Assert.Equal("05.03.2026 False False", Pencere.DateTimePicker1.Value.ToString("dd.MM.yyyy") & " " & Pencere.CheckBox1.Checked & " " & Pencere.CheckBox2.Checked)
    End Sub

    Public Sub KaydetHatadaEskiTanimlariKorur()
        SirketEkle("G02", "Korunan")
        Dim Pencere = Formlar.SIRKETTANIM
        Pencere.Show()
        Pencere.Combo1.SelectedItem = "G02 - Korunan"
        ' The first save stores Aktif, so the failing save has something to preserve.
        Kullanici.Yap(AddressOf Pencere.Button1.PerformClick, "Yes")
        Pencere.CheckBox1.Checked = False
        Pencere.CheckBox2.Checked = False
        Calistir("alter table [dbo].[TANIMLAR] add constraint TanimSiniri check (SirketKod <> 'G02' or Tanim <> 'Pasif')")
        Basarisiz(Sub() Kullanici.Yap(AddressOf Pencere.Button1.PerformClick, "Yes"))
        Assert.Equal("Aktif", Deger("select Tanim from dbo.TANIMLAR where TanimTuru = 'AktifPasif' and SirketKod = 'G02'"))
        ' The Sirketler write, which the constraint does not block, is undone as well.
        Assert.Equal("Aktif", Deger("select Durumu from dbo.Sirketler where SirketKod = 'G02'"))
    End Sub

    Public Sub KaydetSirketSecilmedenReddedilir()
        Dim Onceki = Deger("select count(*) from dbo.TANIMLAR")
        Formlar.SIRKETTANIM.Show()
        Assert.Equal({"Lütfen Şirket Seçiniz!"}, Kullanici.Yap(AddressOf Formlar.SIRKETTANIM.Button1.PerformClick))
        Assert.Equal(Onceki, Deger("select count(*) from dbo.TANIMLAR"))
    End Sub
End Class
