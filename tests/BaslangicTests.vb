Public Class BaslangicTests
    Public Sub AnaPencereMenusuHerPencereyiAcar()
        Dim Ana As New ANAPENCERE
        Ana.Show()
        Dim Ogeler = CType(Ana.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem)().ToList()
        Assert.Equal({"Şirketler", "Şirket Tanımları", "Muhasebe Fiş Birleştirme", "Muhasebe İşlemleri Devri", "Taahhüt İşlemleri Transferi",
                      "Kullanıcı Değişikliği", "Çek Senet Evrak No Düzenleme", "Evrak No Düzenleme", "Fiş No Düzenleme"}, Ogeler.Select(Function(o) o.Text))
        Dim Acilan As New List(Of String)
        For Each Oge In Ogeler
            Kullanici.Yap(AddressOf Oge.PerformClick, New Action(Of Form)(Sub(f)
                                                                           Acilan.Add(f.Text)
                                                                           f.Close()
                                                                       End Sub))
        Next
        Assert.Equal(9, Acilan.Count)
        Assert.Equal("Şirketler", Acilan(0))
        Ana.Close()
    End Sub
End Class
