''' <summary>
''' Opens every window of the main menu twice and checks that each opening gives a fresh window with
''' the same list contents as the first. Kullanici.Yap clicks each item while a dialog step records
''' and closes any window shown modally; otherwise the window is the one open form besides the main
''' window. The combo box items of each opening are flattened into one string. The two strings must
''' match, which fails if a list gains its rows again on reopening.
''' </summary>
Public Class BaslangicTests
    Public Sub AnaPencereMenusuHerPencereyiAcarVeIkinciAcilistaListeYinelenmez()
        SirketEkle("Y01", "Menüden")
        Formlar.SIRKETACILIS.Close()
        Dim Ana As New ANAPENCERE
        Ana.Show()
        Dim Ogeler = CType(Ana.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem)().ToList()
        Assert.Equal({"Şirketler", "Şirket Tanımları", "Muhasebe Fiş Birleştirme", "Muhasebe İşlemleri Devri", "Taahhüt İşlemleri Transferi",
                      "Kullanıcı Değişikliği", "Çek Senet Evrak No Düzenleme", "Evrak No Düzenleme", "Fiş No Düzenleme"}, Ogeler.Select(Function(o) o.Text))
        Dim Acilan As New List(Of String), IkinciListe As New Dictionary(Of String, String)
        For Each Oge In Ogeler
            Dim Listeler As New List(Of String)
            For Acilis = 1 To 2
                ' A window opened modally is closed at once, so that the test reads it rather than waits.
                Dim Pencere As Form = Nothing
                Kullanici.Yap(AddressOf Oge.PerformClick, New Action(Of Form)(Sub(f)
                                                                                Pencere = f
                                                                                f.Close()
                                                                            End Sub))
                ' Single throws unless exactly one form other than Ana is open, which is why
                ' SIRKETACILIS is closed before the main window is made.
                If Pencere Is Nothing Then Pencere = Application.OpenForms.Cast(Of Form)().Single(Function(f) f IsNot Ana)
                Acilan.Add(Pencere.Text)
                Listeler.Add(String.Join(" | ", Kutular(Pencere).Select(Function(k) String.Join(", ", k.Items.Cast(Of Object)()))))
                If Pencere.Visible Then Pencere.Close()
                ' Closing disposes it, so the next opening gets a new window.
                Assert.Equal(True, Pencere.IsDisposed)
            Next
            Assert.Equal(Listeler(0), Listeler(1))
            IkinciListe(Oge.Text) = Listeler(1)
        Next
        Assert.Equal(18, Acilan.Count)
        Assert.Equal("Şirketler", Acilan(0))
        Assert.Equal("Y01 - Menüden", IkinciListe("Şirket Tanımları"))
        Ana.Close()
    End Sub

    ''' <summary>The lists of a window, inside its boxes too.</summary>
    Private Function Kutular(kap As Control) As IEnumerable(Of ComboBox)
        Return kap.Controls.OfType(Of ComboBox)().Concat(kap.Controls.Cast(Of Control)().SelectMany(AddressOf Kutular))
    End Function
End Class
