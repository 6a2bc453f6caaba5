Imports System.Reflection

''' <summary>Runs every public method of each *Tests class on this thread, the program's UI thread.</summary>
Module Program
    ''' <summary>
    ''' Windows Forms controls and dialogs run on a single-threaded apartment thread.
    ''' </summary>
    <STAThread>
    Function Main(args As String()) As Integer
        AyarlariOku()
        Dim passed = 0, failed = 0
        For Each type In GetType(Program).Assembly.GetTypes().Where(Function(t) t.Name.EndsWith("Tests")).OrderBy(Function(t) t.Name)
            ' Public with DeclaredOnly leaves out private helpers and inherited Object methods;
            ' metadata token order gives a fixed run order.
            For Each test In type.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).OrderBy(Function(m) m.MetadataToken)
                Try
                    test.Invoke(Activator.CreateInstance(type), Nothing)
                    passed += 1
                    Console.WriteLine("PASS " & type.Name & "." & test.Name)
                Catch ex As TargetInvocationException
                    failed += 1
                    Console.WriteLine("FAIL " & type.Name & "." & test.Name & ": " & ex.InnerException.ToString())
                Finally
                    ' ToList copies the collection first, because closing a form removes it from
                    ' OpenForms during the loop.
                    For Each form In Application.OpenForms.Cast(Of Form)().ToList()
                        form.Close()
                    Next
                    ' Each test starts with new default instances.
                    For Each instance In GetType(WindowsApplication1.My.MyProject.MyForms).GetProperties().Where(Function(p) GetType(Form).IsAssignableFrom(p.PropertyType))
                        ' Setting a My.Forms property to Nothing disposes the default instance, so
                        ' the next access builds a new one.
                        instance.SetValue(Formlar, Nothing)
                    Next
                End Try
            Next
        Next
        Console.WriteLine($"{passed} passed, {failed} failed")
        Return If(failed = 0, 0, 1)
    End Function
End Module
