' A company settings form: it loads every row of Sirketler into Combo1 as "code - name", and each
' later step recovers the company code by taking the first three characters of that text. Picking
' a company reads its stored approval date and Aktif/Pasif flag from TANIMLAR, and its Durumu from
' Sirketler, into the date picker and the two check boxes. Button1 writes those controls back
' after the user confirms.
Imports System.Data.SqlClient
Public Class SIRKETTANIM

    Private Sub SIRKETTANIM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The picker shows this date until a company with a stored approval date is selected.
        Me.DateTimePicker1.Text = "01.01.1900"

        Dim CommandA As SqlCommand
        Dim DataReaderA As SqlDataReader

        Dim cntsqlA As New SqlConnection(Module1.CONNECTION)

        If cntsqlA.State = ConnectionState.Closed Then cntsqlA.Open()
        CommandA = New SqlCommand("Select SirketKod,SirketAdi  from [dbo].[Sirketler]", cntsqlA)
        DataReaderA = CommandA.ExecuteReader()

        ' Each item starts with the code, so the code must be exactly three characters for the
        ' Left(…, 3) lookups elsewhere to match.
        While DataReaderA.Read()
            Me.Combo1.Items.Add(DataReaderA("SirketKod").ToString() & " - " & DataReaderA("SirketAdi").ToString())
        End While
        cntsqlA.Close()
        cntsqlA.Dispose()
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; for example O'K
    ''' becomes O''K.
    ''' </summary>
    Private Shared Function SqlMetni(ByVal deger As String) As String
        Return Replace(deger, "'", "''")
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Combo1.Text = "" Then
            MsgBox("Lütfen Şirket Seçiniz!", MsgBoxStyle.Critical, "Şirket Adı Kontrolü")
            Exit Sub
        End If
        Dim AKTIFLIK As String
        AKTIFLIK = ""
        ' CheckBox2 drives Sirketler.Durumu (Aktif or Gizli), while CheckBox1 drives the TANIMLAR
        ' AktifPasif row (Aktif or Pasif).
        If CheckBox2.Checked Then
            AKTIFLIK = "Aktif"
        Else
            AKTIFLIK = "Gizli"
        End If

        Dim AKTIFPASIF As String
        AKTIFPASIF = ""
        If CheckBox1.Checked Then
            AKTIFPASIF = "Aktif"
        Else
            AKTIFPASIF = "Pasif"
        End If

        If MsgBox("Şirket Tanımları Değişecek. Onaylıyormusunuz?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ARAS") = MsgBoxResult.Yes Then
            ' The deletes and inserts share one transaction, so a failing insert leaves the saved rows as they were.
            Using Baglanti As New SqlConnection(CONNECTION)
                Baglanti.Open()
                Dim Islem As SqlTransaction = Baglanti.BeginTransaction()
                ' Deleting before inserting keeps at most one Onay Tarihi row per company code;
                ' for "001 - X" the code used is "001".
                ClassFunction.TablodaInsertDeleteUpdate("Delete from dbo.TANIMLAR WHERE IslemTuru='Şirket' and FormTuru='Şirket' and TanimTuru='Onay Tarihi' and  SirketKod='" & SqlMetni(Microsoft.VisualBasic.Left(Trim(Combo1.Text), 3)) & "'", Islem)
                ClassFunction.TablodaInsertDeleteUpdate("insert into dbo.TANIMLAR ([IslemTuru],[FormTuru],[TanimTuru],[SirketKod],[Tanim]) values ('Şirket','Şirket','Onay Tarihi','" & SqlMetni(Microsoft.VisualBasic.Left(Trim(Combo1.Text), 3)) & "','" & SqlMetni(Trim(DateTimePicker1.Text)) & "')", Islem)
                ClassFunction.TablodaInsertDeleteUpdate("Delete from dbo.TANIMLAR WHERE IslemTuru='Şirket' and FormTuru='Şirket' and TanimTuru='AktifPasif' and  SirketKod='" & SqlMetni(Microsoft.VisualBasic.Left(Trim(Combo1.Text), 3)) & "'", Islem)
                ClassFunction.TablodaInsertDeleteUpdate("insert into dbo.TANIMLAR ([IslemTuru],[FormTuru],[TanimTuru],[SirketKod],[Tanim]) values ('Şirket','Şirket','AktifPasif','" & SqlMetni(Microsoft.VisualBasic.Left(Trim(Combo1.Text), 3)) & "','" & AKTIFPASIF & "')", Islem)
                ClassFunction.TablodaInsertDeleteUpdate("Update dbo.Sirketler set Durumu='" & AKTIFLIK & "' WHERE SirketKod='" & SqlMetni(Microsoft.VisualBasic.Left(Combo1.Text, 3)) & "'", Islem)
                ' Nothing is saved unless every statement above succeeds and this commit runs.
                Islem.Commit()
            End Using
        End If
    End Sub


    Private Sub Combo1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo1.SelectedIndexChanged

        Dim Dtarihi As String
        Dtarihi = ClassFunction.Tablodanbak("SELECT Tanim from dbo.TANIMLAR WHERE IslemTuru='Şirket' and FormTuru='Şirket' and TanimTuru='Onay Tarihi' and  SirketKod='" & SqlMetni(Microsoft.VisualBasic.Left(Trim(Combo1.Text), 3)) & "'")
        ' In Visual Basic a Nothing string compares equal to "", so a missing row and an empty
        ' Tanim both leave the picker showing its previous date.
        If Dtarihi <> Nothing Then
            Me.DateTimePicker1.Text = Trim(Dtarihi)
        End If
        Dim Durumu As String
        Durumu = ClassFunction.Tablodanbak("SELECT Tanim from dbo.TANIMLAR WHERE IslemTuru='Şirket' and FormTuru='Şirket' and TanimTuru='AktifPasif' and  SirketKod='" & SqlMetni(Microsoft.VisualBasic.Left(Trim(Combo1.Text), 3)) & "'")
        ' With no stored flag the company is shown as Aktif, matching the value Button1 would save
        ' for a checked box.
        If Durumu <> Nothing Then
            If Trim(Durumu) = "Aktif" Then
                CheckBox1.Checked = True
            Else
                CheckBox1.Checked = False
            End If
        Else
            CheckBox1.Checked = True
        End If
        Dim Gorunur As String
        Gorunur = ClassFunction.Tablodanbak("SELECT Durumu from dbo.Sirketler WHERE SirketKod='" & SqlMetni(Microsoft.VisualBasic.Left(Trim(Combo1.Text), 3)) & "'")
        If Gorunur <> Nothing Then
            ' Only an exact "Gizli" clears CheckBox2; any other value, or no row, shows the
            ' company as visible.
            If Trim(Gorunur) = "Gizli" Then
                CheckBox2.Checked = False
            Else
                CheckBox2.Checked = True
            End If
        Else
            CheckBox2.Checked = True
        End If
    End Sub
End Class
