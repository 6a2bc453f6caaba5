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

    ''' <summary>Runs what the user does (a Kullanici.Yap) where a failing statement must stop the job.</summary>
    Sub Basarisiz(eylem As Action)
        Try
            eylem()
        Catch ex As SqlClient.SqlException
            Return
        End Try
        Throw New Exception("expected the action to fail")
    End Sub

    ''' <summary>The codes and names that the Şirketler list shows.</summary>
    Function Liste() As List(Of String)
        Return Formlar.SIRKETACILIS.dataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value & " " & r.Cells(1).Value)).ToList()
    End Function

    Sub Sec(kod As String)
        Dim Grid = Formlar.SIRKETACILIS.dataGridView1
        Grid.CurrentCell = Grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = kod).Cells(0)
    End Sub

    ''' <summary>Chooses the "code - name" entry of a company in a window's list.</summary>
    Sub SirketSec(liste As ComboBox, kod As String)
        liste.SelectedItem = liste.Items.Cast(Of Object)().First(Function(o) CStr(o).StartsWith(kod & " - "))
    End Sub

    ''' <summary>A ledger line, as the rest of the accounting system writes it.</summary>
    Sub Fis(kod As String, hesap As String, tarih As String, fisNo As Integer, aciklama As String, islemTuru As String, fisTipi As String, tutar As Integer)
        Dim Borc = If(islemTuru = "Borç", tutar, 0)
        Calistir($"insert into [{kod}].[MuhasebeIslemleri] ([HesapKodu], [HesapAdi], [Tarih], [FisNo], [MaddeNo], [Aciklama], [IslemTuru], [FisTipi], [Tutar], [BorcTutar], [AlacakTutar]) " &
                 $"values ('{hesap}', 'Hesap {hesap}', '{tarih}', {fisNo}, 1, '{aciklama}', '{islemTuru}', '{fisTipi}', {tutar}, {Borc}, {tutar - Borc})")
    End Sub

    ''' <summary>The given columns of each ledger line of a company, by account, description and row.</summary>
    Function Fisler(kod As String, Optional sutunlar As String = "HesapKodu, Aciklama, IslemTuru, Tutar") As List(Of String)
        Return Satirlar($"select {sutunlar} from [{kod}].[MuhasebeIslemleri] order by HesapKodu, Aciklama, Row_ID")
    End Function

    ''' <summary>Each row of a query as its values joined by spaces; decimals without trailing zeros.</summary>
    Function Satirlar(sql As String) As List(Of String)
        Dim Sonuc As New List(Of String)
        Using Baglanti As New SqlClient.SqlConnection(CONNECTION), Komut As New SqlClient.SqlCommand(sql, Baglanti)
            Baglanti.Open()
            Dim Okuyucu = Komut.ExecuteReader()
            While Okuyucu.Read()
                Sonuc.Add(String.Join(" ", Enumerable.Range(0, Okuyucu.FieldCount).Select(Function(i) If(TypeOf Okuyucu(i) Is Decimal, CDec(Okuyucu(i)).ToString("0.##"), Okuyucu(i).ToString()))))
            End While
        End Using
        Return Sonuc
    End Function
End Module
