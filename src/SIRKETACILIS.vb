' Lists the companies stored in dbo.Sirketler in a grid and lets the user add, edit or delete one.
' Listele reloads the grid whenever the form is activated, which includes regaining focus after
' the modal add and edit dialogs close, and it runs again after a delete. Deleting takes the code
' in the first column of the current row and drops a fixed set of tables held in the schema of
' that name. It then removes the database user and login of the same name and finally deletes the
' company row, sending every statement through ClassFunction.TablodaInsertDeleteUpdate.
Imports system.data.sqlclient
Public Class SIRKETACILIS

    ''' <summary>
    ''' Activated fires each time the form gets focus back, so changes saved in the add or edit
    ''' dialogs show up without an explicit refresh call.
    ''' </summary>
    Private Sub SIRKETACILIS_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Listele()
    End Sub


    ''' <summary>
    ''' Reloads the grid from the database on each call, binding a freshly filled DataSet instead of
    ''' merging into the previous one.
    ''' </summary>
    Public Sub Listele()
        Dim sqlCon As New SqlClient.SqlConnection(CONNECTION)
        Dim Adaptor As New SqlClient.SqlDataAdapter("select SirketKod,SirketAdi from dbo.Sirketler", sqlCon)
        Dim myDataSet As New DataSet
        ' The adapter opens and closes the connection itself when it is closed, so no explicit
        ' Open is needed; the filled table is named KodPenceresi inside the DataSet.
        Adaptor.Fill(myDataSet, "KodPenceresi")
        dataGridView1.DataSource = myDataSet.Tables("KodPenceresi")
        sqlCon.Close()
        ' Column 0 holds SirketKod and column 1 SirketAdi, following the select order; widths are
        ' set after binding because the columns only exist once DataSource is assigned.
        dataGridView1.Columns(0).Width = 100
        dataGridView1.Columns(1).Width = 170

    End Sub

    Private Sub DeleteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripButton.Click
        ' From here on, a statement that raises an error is skipped and execution continues with
        ' the next one. A table missing from the company's schema therefore does not stop the
        ' remaining drops, and the success message and refresh still run.
        On Error Resume Next

        ' Nothing is selected when the grid is empty, so there is no company to delete.
        If dataGridView1.CurrentRow Is Nothing Then Exit Sub
        ' SK is the company code from the first column; it may carry padding, so each use below
        ' trims it.
        Dim SK As String = dataGridView1.Rows(dataGridView1.CurrentRow.Index).Cells(0).Value

        If MsgBox("Şirketi Silmek İstiyor Musunuz?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "ARAS") = MsgBoxResult.Yes Then

            ' A second confirmation names the company, because all of its tables are dropped in
            ' the steps that follow.
            If MsgBox(Trim(SK) & " Şirketine Ait Tüm Tablolar Silinecektir. Emin Misiniz?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "ARAS") = MsgBoxResult.Yes Then

                ' Each table is addressed as schema.table with the trimmed code as the schema,
                ' e.g. code "AB01 " gives [AB01].[CariHesapIslemleri].
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[CariHesapIslemleri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[CariHesapKartlari]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[KOD]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[Kullanicilar]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[StokKartlari]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[StokIslemleri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[SayimIslemleri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[GeriOdemePlani]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[GeriOdemeIslemleri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[FaturaBilgileri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[SiparisIslemleri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[AlinanCekler]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[VerilenCekler]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[AlinanSenetler]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[VerilenSenetler]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TeklifIslemleri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[OdemePlani]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TahsilatPlani]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahutIsTakibi]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahutTeklif]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahutAciklama]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahutPrimTakibi]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[BoruCapHesap]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[MuhasebeHesapKartlari]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[MuhasebeMasrafMerkeziKartlari]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[MuhasebeIslemleri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[MuhasebeGrupKartlari]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[UretimRecetesi]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[MuhasebeEntegrasyonTablosu]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TeklifAciklama]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[ENFDONEM]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[ENFSERMAYE]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[ENFDETAY]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[KARMAKOLI]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[KarmaKoli2]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[SilinenKayitlar]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[SonEvrakNolar]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahhutMDetay]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahhutMaliyet]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahhutTeklifMaliyet]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[AciklamaTanimlar]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahhutProjeTakibi]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahhutUstaBilgileri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahhutTeklifUstaBilgileri]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[TaahhutKesifOzeti]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[EYLEMVEGOREVLER]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[CRMKOD]")

                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[ProjeKaynaklar]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[ProjeTakibi]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[ProjeKategoriler]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[ProjeGorevler]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[UstaKartlari]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[ProjeGorevAciklama]")

                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[MuhasebeIsletmeKodlari]")
                ClassFunction.TablodaInsertDeleteUpdate("drop table [" & Trim(SK) & "].[MuhasebeIsletme]")


                ' The code also serves as the name of a database user and a server login; the
                ' user's access is revoked before the login is dropped. Single quotes are doubled
                ' for the string literal, so O'K becomes 'O''K'.
                ClassFunction.TablodaInsertDeleteUpdate("exec sp_revokedbaccess '" & Replace(Trim(SK), "'", "''") & "'")

                ClassFunction.TablodaInsertDeleteUpdate("exec sp_droplogin '" & Replace(Trim(SK), "'", "''") & "'")

                ' The company row is deleted last, so the grid stops listing it only after the
                ' schema's tables, user and login have been handled.
                ClassFunction.TablodaInsertDeleteUpdate("delete from dbo.Sirketler where SirketKod='" & Replace(Trim(SK), "'", "''") & "'")



                MsgBox("Şirket Bilgileri Başarı İle Silinmiştir..!", MsgBoxStyle.Critical, "ARAS")
                ' Reload so the deleted company disappears from the grid at once.
                Listele()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Opens the add dialog modally; when it closes the form is activated again and Listele reloads
    ''' the grid.
    ''' </summary>
    Private Sub AddToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripButton.Click
        SIRKETEKLEMEPENCERESI.ShowDialog()
    End Sub

    ''' <summary>
    ''' Does nothing when no row is current; otherwise preloads the edit dialog with the trimmed
    ''' code and name of the current row before showing it modally.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        If dataGridView1.CurrentRow Is Nothing Then Exit Sub
        SIRKETDEGISTIRMEPENCERESI.MaskEdBox1.Text = Trim(dataGridView1.Rows(dataGridView1.CurrentRow.Index).Cells(0).Value)
        SIRKETDEGISTIRMEPENCERESI.Text2.Text = Trim(dataGridView1.Rows(dataGridView1.CurrentRow.Index).Cells(1).Value)
        SIRKETDEGISTIRMEPENCERESI.ShowDialog()
    End Sub
End Class
