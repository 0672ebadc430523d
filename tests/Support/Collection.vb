''' <summary>
''' The program's forms share one thread and one SQL Server stand-in, so every test class joins this
''' one collection: the tests run one at a time, and the stand-ins stop when the last has run.
''' </summary>
<Xunit.CollectionDefinition("Station")>
Public Class StationCollection
    Implements ICollectionFixture(Of StationFixture)
End Class

Public Class StationFixture
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Station.StopAll()
    End Sub
End Class
