''' <summary>The main window: its menu opens each window.</summary>
Public Class ANAPENCERE
    Inherits Form

    Public Sub New()
        Text = "Muhasebe"
        Size = New Size(400, 300)
        ' The nine items are added in this order, and BaslangicTests checks their texts in exactly
        ' this order, so adding or moving one means changing that test.
        Dim Pencereler As New ToolStripMenuItem("Pencereler")
        Pencereler.DropDownItems.Add("Şirketler", Nothing, Sub() SIRKETACILIS.Show())
        Pencereler.DropDownItems.Add("Şirket Tanımları", Nothing, Sub() SIRKETTANIM.Show())
        Pencereler.DropDownItems.Add("Muhasebe Fiş Birleştirme", Nothing, Sub() FISBIRLESTIRME.Show())
        Pencereler.DropDownItems.Add("Muhasebe İşlemleri Devri", Nothing, Sub() MHIDEVIR.Show())
        Pencereler.DropDownItems.Add("Taahhüt İşlemleri Transferi", Nothing, Sub() TAAHHUTDEVRI.Show())
        Pencereler.DropDownItems.Add("Kullanıcı Değişikliği", Nothing, Sub() KULLANICIDEVIR.Show())
        Pencereler.DropDownItems.Add("Çek Senet Evrak No Düzenleme", Nothing, Sub() CEKSENETNODUZENLEME.Show())
        Pencereler.DropDownItems.Add("Evrak No Düzenleme", Nothing, Sub() ISLETMEKAYITNODUZENLEME.Show())
        Pencereler.DropDownItems.Add("Fiş No Düzenleme", Nothing, Sub() MUHFISNODUZENLEME.Show())
        ' Setting MainMenuStrip alone does not show the menu, so it is also added to Controls; the
        ' tests reach the items through this property, so both steps are needed.
        MainMenuStrip = New MenuStrip
        MainMenuStrip.Items.Add(Pencereler)
        Controls.Add(MainMenuStrip)
    End Sub
End Class
