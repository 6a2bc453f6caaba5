''' <summary>
''' Drives the companies list window through its toolbar buttons. Adding a company opens a dialog
''' and asks for confirmation, then creates a login role, a database user, a schema full of tables
''' and a Sirketler row. Changing and deleting act on the grid's current row, chosen with Sec. Each
''' test answers the questions through Kullanici.Yap and compares the messages shown. It then checks
''' the catalog views, the Sirketler table and the grid shown by Liste. Refusals and validation
''' errors must leave the database and the list untouched.
''' </summary>
Public Class SirketTests
    Public Sub EkleSirketiHerSeyiyleAcarVeListeler()
        Dim Mesajlar = SirketEkle("A01", "Birinci")
        Assert.Equal({"A01 Nolu Şirket Açılacak. Emin Misiniz?", "Şirket Açılış İşlemleri Tamamlanmıştır..!"}, Mesajlar)
        SirketEkle("A02", "İkinci")
        Assert.Equal("Aktif", Deger("select Durumu from dbo.Sirketler where SirketKod='A01'"))
        ' Donemi is 1 January of the year the test runs in.
        Assert.Equal("01.01." & Date.Now.Year, Deger("select Donemi from dbo.Sirketler where SirketKod='A01'"))
        Assert.Equal(True, Liste().Contains("A01 Birinci") AndAlso Liste().Contains("A02 İkinci"))
        ' The role is not a superuser and is listed lowercase in pg_roles; sysusers lists it in
        ' upper case. The schema holds 51 tables and 45 indexes.
        Assert.Equal("1", Deger("select count(*) from pg_roles where rolname = 'a01' and not rolsuper"))
        Assert.Equal("A01", Deger("select name from sysusers where name = 'A01'"))
        Assert.Equal("51", Deger("select count(*) from information_schema.tables where table_schema = 'a01'"))
        Assert.Equal("45", Deger("select count(*) from pg_indexes where schemaname = 'a01'"))
    End Sub

    Public Sub EkleYanlisKoduVeBosAdiReddederHayirdaYazmaz()
        SirketEkle("B01", "Var")
        ' B02 exists only as a login and database user, with no Sirketler row, so the duplicate
        ' check must also cover database users.
        Calistir("exec sp_addlogin 'B02','x','MUHASEBE'")
        Calistir("exec sp_grantdbaccess 'B02','B02'")
        Assert.Equal({"Şirket Kodu Daha Önce Kullanılmıştır!"}, SirketEkle("B01", "Yine"))
        Assert.Equal({"Şirket Kodu Daha Önce Kullanılmıştır!"}, SirketEkle("B02", "Kullanıcı"))
        Assert.Equal({"Şirket Kodu Boş Geçilemez!"}, SirketEkle("", "Kodsuz"))
        Assert.Equal({"Şirket Kısa Adı Boş Geçilemez!"}, SirketEkle("B03", ""))
        ' Answering No ends the job after the question, so no B03 user or row is made.
        Assert.Equal({"B03 Nolu Şirket Açılacak. Emin Misiniz?"}, SirketEkle("B03", "Vazgeçilen", "No"))
        Assert.Equal("0", Deger("select count(*) from dbo.Sirketler where SirketKod in ('B02', 'B03')"))
        Assert.Equal(Nothing, Deger("select name from sysusers where name = 'B03'"))
    End Sub

    Public Sub ListeEtkinlesinceYenilenir()
        SirketEkle("C01", "Eski Ad")
        Calistir("update dbo.Sirketler set SirketAdi = 'Yeni Ad' where SirketKod = 'C01'")
        ' A direct update is not shown until the list reloads.
        Assert.Equal(False, Liste().Contains("C01 Yeni Ad"))
        ' Xvfb has no window manager to activate the window, so the test raises the event that activation raises.
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Formlar.SIRKETACILIS, {EventArgs.Empty})
        Assert.Equal(True, Liste().Contains("C01 Yeni Ad"))
    End Sub

    Public Sub DegistirSeciliSirketinAdiniKaydeder()
        SirketEkle("D01", "Önceki")
        SirketEkle("D02", "Öteki")
        Sec("D01")
        Dim Gelen As String = Nothing
        ' The handler works the modal change window; Gelen records what it showed before the edit.
        Dim Mesajlar = Kullanici.Yap(AddressOf Formlar.SIRKETACILIS.ToolStripButton1.PerformClick, New Action(Of Form)(
            Sub(f)
                Dim Pencere = CType(f, SIRKETDEGISTIRMEPENCERESI)
                Gelen = Pencere.MaskEdBox1.Text & " " & Pencere.Text2.Text & " " & Pencere.MaskEdBox1.ReadOnly
                Pencere.Text2.Text = "Sonraki"
                Pencere.Button1.PerformClick()
            End Sub), "Yes")
        ' The code arrives prefilled and read-only, so only the name can change.
        Assert.Equal("D01 Önceki True", Gelen)
        Assert.Equal({"D01 Nolu Şirket Bilgileri Değiştirilecek Emin Misiniz?", "ŞirketBilgileri Değiştirilmiştir..!"}, Mesajlar)
        Assert.Equal("Sonraki", Deger("select SirketAdi from dbo.Sirketler where SirketKod = 'D01'"))
        Assert.Equal("Öteki", Deger("select SirketAdi from dbo.Sirketler where SirketKod = 'D02'"))
        Assert.Equal(True, Liste().Contains("D01 Sonraki"))
    End Sub

    ''' <summary>
    ''' Counts sessions on the master database, to see whether clicks leave connections open.
    ''' </summary>
    Private Const MasterBaglantilari = "select count(*) from pg_stat_activity where datname = 'master'"

    Public Sub DegistirBosAdiReddeder()
        SirketEkle("E01", "Adlı")
        Sec("E01")
        Dim Onceki = Deger(MasterBaglantilari)
        Dim Mesajlar = Kullanici.Yap(AddressOf Formlar.SIRKETACILIS.ToolStripButton1.PerformClick, New Action(Of Form)(
            Sub(f)
                Dim Pencere = CType(f, SIRKETDEGISTIRMEPENCERESI)
                Pencere.Text2.Text = ""
                ' Each click shows the same message and keeps the window open, so it is closed by
                ' hand afterwards.
                For i = 1 To 5
                    Pencere.Button1.PerformClick()
                Next
                Pencere.Close()
            End Sub))
        Assert.Equal(Enumerable.Repeat("Şirket Kısa Adı Boş Geçilemez!", 5), Mesajlar)
        ' Each click's master connection goes back to the pool, so no click opens one more.
        Assert.Equal(True, CInt(Deger(MasterBaglantilari)) <= CInt(Onceki))
        Assert.Equal("Adlı", Deger("select SirketAdi from dbo.Sirketler where SirketKod = 'E01'"))
    End Sub

    Public Sub SilIkiEvettenSonraSirketiTumuyleSiler()
        SirketEkle("F01", "Silinecek")
        SirketEkle("F02", "Kalacak")
        ' One table is already gone, and deletion must still finish and remove the rest.
        Calistir("drop table [F01].[KOD]")
        Sec("F01")
        ' Two confirmations are needed, and the messages must come in this order.
        Dim Mesajlar = Kullanici.Yap(AddressOf Formlar.SIRKETACILIS.DeleteToolStripButton.PerformClick, "Yes", "Yes")
        Assert.Equal({"Şirketi Silmek İstiyor Musunuz?", "F01 Şirketine Ait Tüm Tablolar Silinecektir. Emin Misiniz?", "Şirket Bilgileri Başarı İle Silinmiştir..!"}, Mesajlar)
        Assert.Equal("0", Deger("select count(*) from information_schema.tables where table_schema = 'f01'"))
        Assert.Equal(Nothing, Deger("select name from sysusers where name = 'F01'"))
        Assert.Equal(Nothing, Deger("select rolname from pg_roles where rolname = 'f01'"))
        Assert.Equal(Nothing, Deger("select SirketKod from dbo.Sirketler where SirketKod = 'F01'"))
        Assert.Equal(False, Liste().Contains("F01 Silinecek"))
        ' F02 keeps all 51 tables after F01 is deleted.
        Assert.Equal("51", Deger("select count(*) from information_schema.tables where table_schema = 'f02'"))
        Sec("F02")
        ' Refusing the second question leaves F02 whole.
        Kullanici.Yap(AddressOf Formlar.SIRKETACILIS.DeleteToolStripButton.PerformClick, "Yes", "No")
        Assert.Equal("51", Deger("select count(*) from information_schema.tables where table_schema = 'f02'"))
        Assert.Equal("F02", Deger("select SirketKod from dbo.Sirketler where SirketKod = 'F02'"))
    End Sub
End Class
