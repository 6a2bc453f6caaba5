Imports System.Data.SqlClient

Module ClassFunction
    ''' <summary>Runs one statement on CONNECTION; a failure reaches the caller as the SqlException.</summary>
    Public Function TablodaInsertDeleteUpdate(ByVal sql As String) As Integer
        Using Baglanti As New SqlConnection(CONNECTION), Komut As New SqlCommand(sql, Baglanti)
            Baglanti.Open()
            Return Komut.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>Runs one statement inside Islem, on its connection; the caller commits.</summary>
    Public Function TablodaInsertDeleteUpdate(ByVal sql As String, ByVal Islem As SqlTransaction) As Integer
        Using Komut As New SqlCommand(sql, Islem.Connection, Islem)
            Return Komut.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>The first column of the first row as text; Nothing when there is no row.</summary>
    Public Function Tablodanbak(ByVal sql As String) As String
        Using Baglanti As New SqlConnection(CONNECTION), Komut As New SqlCommand(sql, Baglanti)
            Baglanti.Open()
            Dim Sonuc As Object = Komut.ExecuteScalar()
            If Sonuc Is Nothing Then Return Nothing
            Return Sonuc.ToString()
        End Using
    End Function
End Module
