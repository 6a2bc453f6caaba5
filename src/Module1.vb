Module Module1
    ''' <summary>The program's database on the server of the settings.</summary>
    Public CONNECTION As String
    ''' <summary>The master database of the same server.</summary>
    Public CONNECTIONMASTER As String
    Public DATABASENAME As String
    ''' <summary>The password of each new company login.</summary>
    Public USERPWD As String
    ''' <summary>The user recorded on entries.</summary>
    Public KULLANICI As String

    Sub Main()
        AyarlariOku()
        ' A failing statement stops its job (a transaction rolls back what the job had done) and is shown, while the
        ' program goes on.
        AddHandler Application.ThreadException, Sub(sender, e) MsgBox(e.Exception.Message, MsgBoxStyle.Critical)
        Application.Run(ANAPENCERE)
    End Sub

    Public Sub AyarlariOku()
        DATABASENAME = My.Settings.DATABASENAME
        USERPWD = My.Settings.USERPWD
        KULLANICI = My.Settings.KULLANICI
        CONNECTIONMASTER = "Data Source=" & My.Settings.SUNUCU & ";Initial Catalog=master;User ID=" & My.Settings.GIRIS & ";Password=" & My.Settings.SIFRE
        CONNECTION = Replace(CONNECTIONMASTER, "master", DATABASENAME)
    End Sub
End Module
