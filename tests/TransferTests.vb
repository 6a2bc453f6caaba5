''' <summary>
''' Checks two transfer windows. One copies projects from a source company's schema into a target
''' company. The tests seed each project as a project row, a category, a resource and a task, then
''' compare row counts of the four tables with Projeler. The other window hands one user's task
''' assignments and permissions to another user, chosen by two check boxes. Kullananlar reads its
''' effect as six counts. Both windows are expected to refuse bad choices before writing. A failed
''' project copy must leave the target empty and be repeatable.
''' </summary>
Public Class TransferTests
    ''' <summary>A project with one category, one resource and one task, as the rest of the system writes them.</summary>
    Private Sub Proje(kod As String, evrakNo As String, diger2 As String, anlasma As Integer)
        ' A project with 'True' in Diger2 is not copied, as the first transfer test shows.
        Calistir($"insert into [{kod}].[ProjeTakibi] ([Tarih], [EvrakNo], [Seri], [IdNo], [CHKKodu], [CHKAdi], [Diger2], [AnlasmaTutari]) values ('2026-02-01', '{evrakNo}', 'A', 1, '120', 'Müşteri', '{diger2}', {anlasma})")
        ' The task row's ID points at category K{evrakNo}, and GorevID G{evrakNo} links the
        ' resource to the task.
        Calistir($"insert into [{kod}].[ProjeKategoriler] ([EvrakNo], [ID], [ParentID], [ProjectKey], [TaskName], [TaskStartTime], [TaskFinishTime], [TaskDuration], [Onculler], [TaskPercentComplete], [Constraint], [SablonID], [MilesStone], [OnculTask], [Kullanan], [Gun2], [Gun3], [ConstraintDateTime], [SonTarih], [SiraNo]) " &
                 $"values ('{evrakNo}', 'K{evrakNo}', '0', 'P', 'Kategori {evrakNo}', '2026-02-01', '2026-02-10', '9', '', '0', '', 'S', 'H', '', 'U1', '', '', '', '', 1)")
        ' The resource's own EvrakNo is E9; it reaches the project through ProjeNo.
        Calistir($"insert into [{kod}].[ProjeKaynaklar] ([Tip], [Aciklama], [HesapKodu], [HesapAdi], [EvrakNo], [ProjeNo], [Miktar], [GorevID], [GorevAdi], [IDHesapKodu], [Kaydeden], [DevirNormal]) " &
                 $"values ('Malzeme', 'Kaynak {evrakNo}', '150', 'Stok', 'E9', '{evrakNo}', 3, 'G{evrakNo}', 'Görev', '150', 'U1', 'Normal')")
        Calistir($"insert into [{kod}].[ProjeGorevler] ([EvrakNo], [GorevID], [ID], [TaskName], [TaskStartTime], [TaskFinishTime], [BaslangicPlanTarihi], [BitisPlanTarihi], [Usta], [Planlama], [TaskDuration], [Onculler], [SablonID], [OnculTask], [Kullanan], [Kullanan2], [Durum], [Okundu]) " &
                 $"values ('{evrakNo}', 'G{evrakNo}', 'K{evrakNo}', 'Görev {evrakNo}', '2026-02-01', '2026-02-02', '2026-02-01', '2026-02-02', 'Usta', 'Plan', '1', '', 'S', '', 'U1', 'U2', 'Açık', 'H')")
    End Sub

    Private Function Aktar(kaynak As String, hedef As String) As List(Of String)
        Formlar.TAAHHUTDEVRI.Show()
        SirketSec(Formlar.TAAHHUTDEVRI.Combo1, kaynak)
        SirketSec(Formlar.TAAHHUTDEVRI.Combo2, hedef)
        ' Combo1 is the source company and Combo2 the target.
        Return Kullanici.Yap(AddressOf Formlar.TAAHHUTDEVRI.Button1.PerformClick)
    End Function

    Private Function Projeler(kod As String) As String
        ' Row counts of ProjeTakibi, ProjeKategoriler, ProjeKaynaklar and ProjeGorevler in that
        ' order, so one copied project reads "1|1|1|1".
        Return String.Join("|", Enumerable.Range(0, 4).Select(Function(i) Deger($"select count(*) from [{kod}].[{ {"ProjeTakibi", "ProjeKategoriler", "ProjeKaynaklar", "ProjeGorevler"}(i)}]")))
    End Function

    Public Sub TaahhutTransferiAcikProjeleriTumuyleKopyalar()
        SirketEkle("M01", "Kaynak")
        SirketEkle("M02", "Hedef")
        Proje("M01", "P1", "False", 5000)
        Proje("M01", "P2", "True", 800)
        Assert.Equal({"İşlem Tamamlanmıştır"}, Aktar("M01", "M02"))
        Assert.Equal("1|1|1|1", Projeler("M02"))
        Assert.Equal("P1", Deger("select EvrakNo from [M02].[ProjeTakibi]"))
        Assert.Equal("0", Deger("select AnlasmaTutari from [M02].[ProjeTakibi]").Replace(",00", ""))
        ' The agreed 5000 moves into DevirAnlasmaTutari and AnlasmaTutari becomes 0; Replace drops
        ' a ",00" tail from the text read back.
        Assert.Equal("5000", Deger("select DevirAnlasmaTutari from [M02].[ProjeTakibi]").Replace(",00", ""))
        Assert.Equal("Kategori P1", Deger("select TaskName from [M02].[ProjeKategoriler]"))
        ' The copied resource has an empty EvrakNo, hence the leading space, DevirNormal 'Devir'
        ' and ProjeNo P1.
        Assert.Equal(" Devir P1", Deger("select EvrakNo from [M02].[ProjeKaynaklar]") & " " & Deger("select DevirNormal from [M02].[ProjeKaynaklar]") & " " & Deger("select ProjeNo from [M02].[ProjeKaynaklar]"))
        Assert.Equal("Görev P1", Deger("select TaskName from [M02].[ProjeGorevler]"))
        ' The source keeps both projects, so the transfer copies rather than moves.
        Assert.Equal("2|2|2|2", Projeler("M01"))
    End Sub

    Public Sub TaahhutTransferiAyniSirketiVeCakismayiReddeder()
        SirketEkle("N01", "Kaynak")
        SirketEkle("N02", "Hedef")
        Proje("N01", "P1", "False", 5000)
        Proje("N02", "P1", "False", 100)
        Assert.Equal({"Şirket Kodları Aynı Olamaz!"}, Aktar("N01", "N01"))
        Assert.Equal("1|1|1|1", Projeler("N01"))
        ' The target already holds P1, so nothing is copied and N02 keeps only its own project.
        Assert.Equal({"Projelerde Çakışma Vardır!"}, Aktar("N01", "N02"))
        Assert.Equal("1|1|1|1", Projeler("N02"))
    End Sub

    Public Sub TaahhutTransferiHatadaHicKopyalamazVeYinelenebilir()
        SirketEkle("N03", "Kaynak")
        SirketEkle("N04", "Hedef")
        Proje("N03", "P1", "False", 5000)
        ' The constraint blocks the task copy in the target, so the transfer raises a
        ' SqlException.
        Calistir("alter table [N04].[ProjeGorevler] add constraint GorevSiniri check (TaskName <> 'Görev P1')")
        Basarisiz(Sub() Aktar("N03", "N04"))
        ' The failed run leaves all four target tables empty, not only the task table.
        Assert.Equal("0|0|0|0", Projeler("N04"))
        Calistir("update [N03].[ProjeGorevler] set TaskName = 'Görev P1.1'")
        ' Once the source task is renamed, the same transfer succeeds, so the failed run left
        ' nothing behind that counts as a conflict.
        Assert.Equal({"İşlem Tamamlanmıştır"}, Aktar("N03", "N04"))
        Assert.Equal("1|1|1|1", Projeler("N04"))
    End Sub

    Private Function KullaniciDegistir(ilk As String, ikinci As String, gorevler As Boolean, yetkiler As Boolean) As List(Of String)
        Formlar.KULLANICIDEVIR.Show()
        If ilk <> "" Then Formlar.KULLANICIDEVIR.Combo1.SelectedItem = ilk
        If ikinci <> "" Then Formlar.KULLANICIDEVIR.Combo2.SelectedItem = ikinci
        ' The results below show that Check1 moves task assignments and Check2 moves permissions.
        Formlar.KULLANICIDEVIR.Check1.Checked = gorevler
        Formlar.KULLANICIDEVIR.Check2.Checked = yetkiler
        Dim Mesajlar = Kullanici.Yap(AddressOf Formlar.KULLANICIDEVIR.Button1.PerformClick)
        Formlar.KULLANICIDEVIR.Close()
        Return Mesajlar
    End Function

    Private Function Kullananlar() As String
        ' Six counts for V1: Kullanan and Kullanan2 in dbo.ProjeAltGorev, the same two columns in
        ' [O01].[ProjeGorevler], then GuvenlikAyarlari and KodSahaBasliklari.
        Return String.Join("|", {"select count(*) from dbo.ProjeAltGorev where Kullanan = 'V1'", "select count(*) from dbo.ProjeAltGorev where Kullanan2 = 'V1'",
                                 "select count(*) from [O01].[ProjeGorevler] where Kullanan = 'V1'", "select count(*) from [O01].[ProjeGorevler] where Kullanan2 = 'V1'",
                                 "select count(*) from dbo.GuvenlikAyarlari where Kullanici = 'V1'", "select count(*) from dbo.KodSahaBasliklari where Kullanan = 'V1'"}.Select(AddressOf Deger))
    End Function

    Public Sub KullaniciDegisikligiGorevleriVeYetkileriAktarir()
        SirketEkle("O01", "Görevli")
        For Each Kod In {"V1", "V2"}
            Calistir($"insert into dbo.Kullanicilar (KullaniciKodu) values ('{Kod}')")
        Next
        Calistir("insert into dbo.ProjeAltGorev (Kullanan, Kullanan2) values ('V1', 'X')")
        Calistir("insert into dbo.ProjeAltGorev (Kullanan, Kullanan2) values ('X', 'V1')")
        Proje("O01", "P1", "False", 1)
        Calistir("update [O01].[ProjeGorevler] set Kullanan = 'V1', Kullanan2 = 'V1'")
        Calistir("insert into dbo.GuvenlikAyarlari (Kullanici) values ('V1')")
        For Each Tip In {"CHKKARTTIPI", "SIRKETYETKI", "STOKKARTTIPI"}
            Calistir($"insert into dbo.KodSahaBasliklari (Kullanan, KartTipi) values ('V1', '{Tip}')")
        Next
        Assert.Equal({"İşlem Tamamlanmıştır"}, KullaniciDegistir("V1", "V2", True, False))
        ' With tasks only, every task column holding V1, in dbo and in the company schema, passes
        ' to V2, while the security row and the three header rows stay with V1.
        Assert.Equal("0|0|0|0|1|3", Kullananlar())
        Assert.Equal("1", Deger("select count(*) from [O01].[ProjeGorevler] where Kullanan = 'V2' and Kullanan2 = 'V2'"))
        Assert.Equal("2", Deger("select count(*) from dbo.ProjeAltGorev where Kullanan = 'V2' or Kullanan2 = 'V2'"))
        Assert.Equal({"İşlem Tamamlanmıştır"}, KullaniciDegistir("V1", "V2", False, True))
        ' With permissions only, V1 loses its security row and the CHKKARTTIPI and SIRKETYETKI
        ' headers, but keeps the STOKKARTTIPI one.
        Assert.Equal("0|0|0|0|0|1", Kullananlar())
        Assert.Equal("STOKKARTTIPI", Deger("select KartTipi from dbo.KodSahaBasliklari where Kullanan = 'V1'"))
    End Sub

    Public Sub KullaniciDegisikligiEksikVeAyniKullaniciyiReddeder()
        Calistir("insert into dbo.Kullanicilar (KullaniciKodu) values ('W1')")
        Calistir("insert into dbo.GuvenlikAyarlari (Kullanici) values ('W1')")
        ' The source is checked first, then the target, then that the two differ; none of the
        ' three refusals touches W1's security row.
        Assert.Equal({"Lütfen Kaynak Kullanıcı Seçiniz!"}, KullaniciDegistir("", "W1", True, True))
        Assert.Equal({"Lütfen İlgili Kullanıcı Seçiniz!"}, KullaniciDegistir("W1", "", True, True))
        Assert.Equal({"Kullanıcı Kodları Aynı Olamaz!"}, KullaniciDegistir("W1", "W1", True, True))
        Assert.Equal("1", Deger("select count(*) from dbo.GuvenlikAyarlari where Kullanici = 'W1'"))
    End Sub
End Class
