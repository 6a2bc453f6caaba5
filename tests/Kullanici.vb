Imports System.Reflection

''' <summary>
''' Plays the user: runs an action (a button's click) while a timer answers each message box that comes up,
''' and fills each dialog that the action opens.
''' </summary>
Public Class Kullanici
    ''' <summary>The text of each message box, in order.</summary>
    Public ReadOnly Mesajlar As New List(Of String)
    Private ReadOnly Adimlar As Queue(Of Object)
    Private ReadOnly Gorulen As New HashSet(Of Form)

    ''' <param name="adimlar">For each Yes/No box, the button's text ("Yes" or "No"); for each dialog, an Action(Of Form) that fills it. Boxes with one button are answered OK.</param>
    Public Sub New(ParamArray adimlar() As Object)
        Me.Adimlar = New Queue(Of Object)(adimlar)
    End Sub

    Public Shared Function Yap(eylem As Action, ParamArray adimlar() As Object) As List(Of String)
        Dim k As New Kullanici(adimlar)
        Using Saat As New Timer With {.Interval = 30}
            AddHandler Saat.Tick, AddressOf k.Bak
            Saat.Start()
            eylem()
            Application.DoEvents()
        End Using
        Return k.Mesajlar
    End Function

    Private Sub Bak(sender As Object, e As EventArgs)
        For Each Pencere In Application.OpenForms.Cast(Of Form)().ToList()
            If Not Pencere.Visible OrElse Not Pencere.Modal OrElse Gorulen.Contains(Pencere) Then Continue For
            Gorulen.Add(Pencere)
            If Pencere.GetType().Name = "MessageBoxForm" Then
                Mesajlar.Add(CStr(Pencere.GetType().GetProperty("UIAMessage", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Pencere)))
                Dim Dugmeler = Pencere.Controls.OfType(Of Button)().ToList()
                Dim Cevap = If(Dugmeler.Count = 1, Dugmeler(0).Text, CStr(Adimlar.Dequeue()))
                Dugmeler.First(Function(d) d.Text = Cevap).PerformClick()
            Else
                Dim Doldur = CType(Adimlar.Dequeue(), Action(Of Form))
                Pencere.BeginInvoke(Sub() Doldur(Pencere))
            End If
        Next
    End Sub
End Class
