''' <summary>The checks that the tests make; a failed one throws with what was expected and what came.</summary>
Public Module Assert
    Public Sub Equal(Of T)(beklenen As T, gelen As T)
        If Not Object.Equals(beklenen, gelen) Then Throw New Exception($"expected <{beklenen}>, got <{gelen}>")
    End Sub

    Public Sub Equal(Of T)(beklenen As IEnumerable(Of T), gelen As IEnumerable(Of T))
        If Not beklenen.SequenceEqual(gelen) Then Throw New Exception($"expected <{String.Join("|", beklenen)}>, got <{String.Join("|", gelen)}>")
    End Sub
End Module
