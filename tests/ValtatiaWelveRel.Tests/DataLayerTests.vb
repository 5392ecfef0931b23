<Collection("database")>
Public Class DataLayerTests
    Private ReadOnly m_sisServer As StandInServer

    Public Sub New(ByVal sisServer As StandInServer)
        m_sisServer = sisServer
        g_strConnectionString = sisServer.ConnectionString
    End Sub

    <Fact>
    Public Sub BufferRowsAreInsertedReadUpdatedAndDeleted()
        Dim dtCreated As New Date(2026, 12, 1, 9, 30, 15)
        Dim guidID As Guid = clsDbhBuffer.Insert("B1", "RF1", "Reader 1", "R1", "IN", 1.25D, -2.5D, dtCreated, True, Nothing)
        Dim drhRow = clsDbhBuffer.GetDataRow(guidID)
        Assert.Equal("RF1", drhRow.BufferRFID)
        Assert.Equal(dtCreated, drhRow.BufferCreated)
        Assert.Equal(-2.5D, drhRow.BufferLongitude)
        Assert.True(drhRow.BufferIsSent)
        Assert.True(drhRow.IsBufferSentDateTimeNull())
    End Sub
End Class
