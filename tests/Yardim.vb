''' <summary>What the tests share: the program's default instances, the database, and adding a company as a user does.</summary>
Module Yardim
    Friend ReadOnly Property Formlar As WindowsApplication1.My.MyProject.MyForms
        Get
            Return WindowsApplication1.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>The first column of the first row, through the program's own connection.</summary>
    Function Deger(sql As String) As String
        Return ClassFunction.Tablodanbak(sql)
    End Function

    Sub Calistir(sql As String)
        ClassFunction.TablodaInsertDeleteUpdate(sql)
    End Sub

    ''' <summary>Şirketler, Ekle: fills the code and the short name, presses Ekle and answers the question; returns the messages.</summary>
    Function SirketEkle(kod As String, ad As String, Optional cevap As String = "Yes") As List(Of String)
        Formlar.SIRKETACILIS.Show()
        Return Kullanici.Yap(AddressOf Formlar.SIRKETACILIS.AddToolStripButton.PerformClick, New Action(Of Form)(
            Sub(f)
                Dim Pencere = CType(f, SIRKETEKLEMEPENCERESI)
                Pencere.MaskEdBox1.Text = kod
                Pencere.Text2.Text = ad
                Pencere.Button1.PerformClick()
                If Not Pencere.IsDisposed Then Pencere.Close()
            End Sub), cevap)
    End Function

    ''' <summary>The codes and names that the Şirketler list shows.</summary>
    Function Liste() As List(Of String)
        Return Formlar.SIRKETACILIS.dataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value & " " & r.Cells(1).Value)).ToList()
    End Function

    Sub Sec(kod As String)
        Dim Grid = Formlar.SIRKETACILIS.dataGridView1
        Grid.CurrentCell = Grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = kod).Cells(0)
    End Sub
End Module
