' Lets the user pick a source and a target company, then copies the source's projects whose Diger2
' is 'False' into the target, along with their category, resource and task rows. On load, both
' combo boxes are filled from the Sirketler table. The button handler validates the two choices
' and refuses to copy if any of those projects' EvrakNo already exists in the target. It then runs
' the four INSERT…SELECT statements, passing the same Islem transaction to each, and commits. Each
' company's tables live under a schema named by the first three characters of the chosen combo
' text.
Imports System.Data.SqlClient

Public Class TAAHHUTDEVRI

    Private Sub TAAHHUTDEVRI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A fresh connection is always Closed, so the Open on the next line always runs; closing
        ' the connection at the end also closes the reader.
        Dim msConnection5 As New SqlConnection(CONNECTION)
        Dim myCommand5 As SqlCommand
        Dim myReader5 As SqlDataReader
        If msConnection5.State = ConnectionState.Closed Then msConnection5.Open()
        myCommand5 = New SqlCommand("Select SirketKod,SirketAdi  from [dbo].[Sirketler]", msConnection5)
        myReader5 = myCommand5.ExecuteReader
        Do While myReader5.Read
            ' Both lists receive the same "code - name" strings. For example, SirketKod "ABC" and
            ' SirketAdi "X" give "ABC - X", and Left(…, 3) later turns that into the schema [ABC].
            Combo1.Items.Add(myReader5("SirketKod").ToString + " - " + myReader5("SirketAdi").ToString)
            Combo2.Items.Add(myReader5("SirketKod").ToString + " - " + myReader5("SirketAdi").ToString)
        Loop
        msConnection5.Close()
        msConnection5.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kontrol As String
        ' These checks test the combo text rather than SelectedIndex. The two companies are only
        ' read from the lists again when this button is clicked.
        If Combo1.Text = "" Then
            MsgBox("Lütfen Kaynak Şirket Seçiniz!", MsgBoxStyle.Critical, "Şirket Adı Kontrolü")
            Exit Sub
        End If
        If Combo2.Text = "" Then
            MsgBox("Lütfen İlgili Şirket Seçiniz!", MsgBoxStyle.Critical, "Şirket Adı Kontrolü")
            Exit Sub
        End If
        ' Both lists hold identical strings, so choosing the same company on both sides yields
        ' equal text here.
        If Trim(Combo1.Text) = Trim(Combo2.Text) Then
            MsgBox("Şirket Kodları Aynı Olamaz!", MsgBoxStyle.Information, "Aras")
            Exit Sub
        End If
        '*** Projelerde çakışma olmaması için kontrol 
        kontrol = ClassFunction.Tablodanbak("select EvrakNo from [" + Microsoft.VisualBasic.Left(Combo1.Text, 3) + "].ProjeTakibi where Diger2='False' and EvrakNo in (select EvrakNo from [" + Microsoft.VisualBasic.Left(Combo2.Text, 3) + "].ProjeTakibi)")
        ' The query looks for any source project with Diger2 = 'False' whose EvrakNo is already in
        ' the target's ProjeTakibi. In VB, comparing a String with Nothing treats Nothing as "",
        ' so an empty result passes and any returned EvrakNo stops the copy. The copy never
        ' changes the source rows, so running it again for the same pair is caught here.
        If kontrol <> Nothing Then
            MsgBox("Projelerde Çakışma Vardır!")
            Exit Sub
        End If
        ' The four copies share one transaction, so a failing copy leaves the target as it was.
        Using Baglanti As New SqlConnection(CONNECTION)
            Baglanti.Open()
            ' Every statement filters source rows through their project's Diger2 in source
            ' ProjeTakibi, read WITH(NOLOCK). A row whose project is missing there gets NULL and
            ' is skipped. ProjeKaynaklar matches projects on ProjeNo, writes '' into EvrakNo and
            ' marks DevirNormal as 'Devir'. The ProjeTakibi copy also zeroes NakitTahsilat,
            ' Senetler and Cekler, and blanks the five *EvrakNo columns. For example, a project
            ' with AnlasmaTutari 1000 lands with AnlasmaTutari 0 and DevirAnlasmaTutari 1000.
            Dim Islem As SqlTransaction = Baglanti.BeginTransaction()
            '*** Fonksiyon ile ilgili şirket adındaki veri tabanındaki ProjeTakibi tablosunu kaynak şirketten  
            '**  yeni eklenen projeyi insert edecek 
            '**  Buradaki Insert ile kaynak şirketteki devredilen Proje Anlaşma Tutarlı 0 olarak ayarlanmıştır.  
            '**  Orjiinal Anlaşma Tutarı ise Devir Anlaşma Tutarı kolonuna aktarılmaktadır.Bu şekilde 
            '**  yeni eklenen proje de 
            '**  devirden gelen proje olduğu anlaşılabilsin ve bu daha sonra kar kısmında
            '**  kullanılabilsin
            ClassFunction.TablodaInsertDeleteUpdate("INSERT INTO [" + Microsoft.VisualBasic.Left(Combo2.Text, 3) + "].ProjeTakibi " + _
            "([Tarih], [EvrakNo], [Seri], [IdNo], [CHKKodu], [CHKAdi], [Adres1], [Adres2], [Adres3], [Telefon1], [Telefon2], [Diger1], [Diger2], [Diger3], [DigerTutar1], [DigerTutar2], [DigerTutar3], [Teklif], [Diger1Aciklama], [Diger2Aciklama], [Diger3Aciklama], [Diger4Aciklama], [Diger5Aciklama], [Diger6Aciklama], [Diger7Aciklama], [Diger8Aciklama], [Diger9Aciklama], [Diger10Aciklama], [AnlasmaTutari], [NakitTahsilat], [Senetler], [Cekler], [ProjeMaliyeti], [Iadeler], [Iscilik], [IscilikDiger], [IscilikTedarik], [SenetVadeFarki], [CekVadeFarki], [KdvOtomatik], [Kdv], [ToplamMaliyet], [Kar], [KarYuzdesi], [AnlasmaTutariEvrakNo], [PesinatEvrakNo], [SenetlerEvrakNo], [CeklerEvrakNo], [IadelerEvrakNo], [EkMaliyet], [EkMaliyetYuzde], [DevirAnlasmaTutari]) select [Tarih], [EvrakNo], [Seri], [IdNo], [CHKKodu], [CHKAdi], [Adres1], [Adres2], [Adres3], [Telefon1], [Telefon2], [Diger1], [Diger2], [Diger3], [DigerTutar1], [DigerTutar2], [DigerTutar3], [Teklif], [Diger1Aciklama], [Diger2Aciklama], [Diger3Aciklama], [Diger4Aciklama], [Diger5Aciklama], [Diger6Aciklama], [Diger7Aciklama], [Diger8Aciklama], [Diger9Aciklama], [Diger10Aciklama], 0, 0, 0, 0, [ProjeMaliyeti], [Iadeler], [Iscilik], [IscilikDiger], [IscilikTedarik], [SenetVadeFarki], [CekVadeFarki], [KdvOtomatik], [Kdv], [ToplamMaliyet], [Kar], [KarYuzdesi], '', '', '', '', '', [EkMaliyet], [EkMaliyetYuzde], [AnlasmaTutari] from [" + Microsoft.VisualBasic.Left(Combo1.Text, 3) + "].ProjeTakibi where Diger2='False'", Islem)
            '*** Ardından Taahhüt İşlemleri hali hazırda ilgi şirketin veri tabanında yer alan projeye eklenmektedir.
            '*** Bu anlamda Kaynak Şirket veri tabanındaki projelerin tüm işlemlerini aynen ilgiliye aktarılmasıdır.
            '*** Proje Kategorilerinin transfer edilmesi için aşağıdaki Query kullanıldı
            ClassFunction.TablodaInsertDeleteUpdate("INSERT INTO [" + Microsoft.VisualBasic.Left(Combo2.Text, 3) + "].ProjeKategoriler " + "([EvrakNo], [ID], [ParentID], [ProjectKey], [TaskName], [TaskStartTime], [TaskFinishTime], [TaskDuration], [Onculler], [TaskPercentComplete], [Constraint], [SablonID], [MilesStone], [OnculTask], [Kullanan], [Aciklama], [Gun2], [Gun3], [ConstraintDateTime], [SonTarih], [SiraNo]) SELECT [EvrakNo], [ID], [ParentID], [ProjectKey], [TaskName], [TaskStartTime], [TaskFinishTime], [TaskDuration], [Onculler], [TaskPercentComplete], [Constraint], [SablonID], [MilesStone], [OnculTask], [Kullanan], [Aciklama], [Gun2], [Gun3], [ConstraintDateTime], [SonTarih], [SiraNo] from [" + Microsoft.VisualBasic.Left(Combo1.Text, 3) + "].ProjeKategoriler D where (Select Diger2 from [" + Microsoft.VisualBasic.Left(Combo1.Text, 3) + "].ProjeTakibi WITH(NOLOCK) where EvrakNo=D.EvrakNo)='False' ", Islem)
            '*** Proje Kaynaklarının transfer edilmesi için aşağıdaki Query kullanıldı
            ClassFunction.TablodaInsertDeleteUpdate("INSERT INTO [" + Microsoft.VisualBasic.Left(Combo2.Text, 3) + "].ProjeKaynaklar " + "([Tip], [Aciklama], [HesapKodu], [HesapAdi], [EvrakNo], [ProjeNo], [Miktar], [Fiyat], [Tutar], [Hakedis], [GorevID], [GorevAdi], [IDHesapKodu], [Kaydeden], [KayitTarihi], [Degistiren], [DegisiklikTarihi], [DevirNormal]) select [Tip], [Aciklama], [HesapKodu], [HesapAdi], '', [ProjeNo], [Miktar], [Fiyat], [Tutar], [Hakedis], [GorevID], [GorevAdi], [IDHesapKodu], [Kaydeden], [KayitTarihi], [Degistiren], [DegisiklikTarihi], 'Devir' from [" + Microsoft.VisualBasic.Left(Combo1.Text, 3) + "].ProjeKaynaklar D where (Select Diger2 from [" + Microsoft.VisualBasic.Left(Combo1.Text, 3) + "].ProjeTakibi WITH(NOLOCK) where EvrakNo=D.ProjeNo)='False' ", Islem)
            '*** Proje Görevlerinin transfer edilmesi için aşağıdaki Query kullanıldı
            ClassFunction.TablodaInsertDeleteUpdate("INSERT INTO [" + Microsoft.VisualBasic.Left(Combo2.Text, 3) + "].ProjeGorevler " + "([EvrakNo], [GorevID], [ID], [TaskName], [TaskStartTime], [TaskFinishTime], [BaslangicPlanTarihi], [BitisPlanTarihi], [Usta], [Planlama], [TaskDuration], [Onculler], [SablonID], [OnculTask], [Kullanan], [Kullanan2], [Durum], [Okundu], [CHKKodu], [CHKAdi], [Onem]) select [EvrakNo], [GorevID], [ID], [TaskName], [TaskStartTime], [TaskFinishTime], [BaslangicPlanTarihi], [BitisPlanTarihi], [Usta], [Planlama], [TaskDuration], [Onculler], [SablonID], [OnculTask], [Kullanan], [Kullanan2], [Durum], [Okundu], [CHKKodu], [CHKAdi], [Onem] from [" + Microsoft.VisualBasic.Left(Combo1.Text, 3) + "].ProjeGorevler D where (Select Diger2 from [" + Microsoft.VisualBasic.Left(Combo1.Text, 3) + "].ProjeTakibi WITH(NOLOCK) where EvrakNo=D.EvrakNo)='False' ", Islem)
            ' Nothing is committed until all four inserts have returned. If an exception leaves
            ' the Using block earlier, disposing the connection discards the uncommitted
            ' transaction, and the message and Close below are not reached.
            Islem.Commit()
        End Using



        MsgBox("İşlem Tamamlanmıştır", MsgBoxStyle.Information)
        ' The form closes after one successful copy, so each opening of the form performs at most
        ' one transfer.
        Me.Close()
    End Sub

    Private Sub Combo2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo2.SelectedIndexChanged

    End Sub
End Class
