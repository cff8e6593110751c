Imports MWSched

Public Class KWSchedTests
    <Fact>
    Public Sub QueKW_Builds()
        Dim oSched As New KWSched
        Assert.NotNull(oSched)
    End Sub
End Class
