''' <summary>The main window: its menu opens each window.</summary>
Public Class ANAPENCERE
    Inherits Form

    Public Sub New()
        Text = "Muhasebe"
        Size = New Size(400, 300)
        Dim Pencereler As New ToolStripMenuItem("Pencereler")
        Pencereler.DropDownItems.Add("Şirketler", Nothing, Sub() SIRKETACILIS.ShowDialog())
        Pencereler.DropDownItems.Add("Şirket Tanımları", Nothing, Sub() SIRKETTANIM.ShowDialog())
        Pencereler.DropDownItems.Add("Muhasebe Fiş Birleştirme", Nothing, Sub() FISBIRLESTIRME.ShowDialog())
        Pencereler.DropDownItems.Add("Muhasebe İşlemleri Devri", Nothing, Sub() MHIDEVIR.ShowDialog())
        Pencereler.DropDownItems.Add("Taahhüt İşlemleri Transferi", Nothing, Sub() TAAHHUTDEVRI.ShowDialog())
        Pencereler.DropDownItems.Add("Kullanıcı Değişikliği", Nothing, Sub() KULLANICIDEVIR.ShowDialog())
        Pencereler.DropDownItems.Add("Çek Senet Evrak No Düzenleme", Nothing, Sub() CEKSENETNODUZENLEME.ShowDialog())
        Pencereler.DropDownItems.Add("Evrak No Düzenleme", Nothing, Sub() ISLETMEKAYITNODUZENLEME.ShowDialog())
        Pencereler.DropDownItems.Add("Fiş No Düzenleme", Nothing, Sub() MUHFISNODUZENLEME.ShowDialog())
        MainMenuStrip = New MenuStrip
        MainMenuStrip.Items.Add(Pencereler)
        Controls.Add(MainMenuStrip)
    End Sub
End Class
