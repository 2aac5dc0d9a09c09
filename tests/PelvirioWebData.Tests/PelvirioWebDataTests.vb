Imports System.Net
Imports ObvoVia.PelvirioWebData

''' <summary>
''' Runs the stand-in service in this process at the client's own address.
''' </summary>
Public Class ServiceFixture
    Implements IDisposable
    Private ReadOnly listener As HttpListener = PelvirioWebDataService.Start(New ObvoVia.PelvirioWebData.PelvirioWebData().Url)

    Public Sub New()
        ' Serving runs on a pool thread so the constructor can return while requests keep being
        ' answered.
        Threading.Tasks.Task.Run(Sub() PelvirioWebDataService.Serve(listener))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes a class fixture after the last test in the class, so stopping here ends
        ' the service once.
        listener.Stop()
    End Sub
End Class

''' <summary>
''' IClassFixture shares one running service across all three tests here.
''' </summary>
Public Class PelvirioWebDataTests
    Implements IClassFixture(Of ServiceFixture)

    <Fact>
    Public Sub DecodesFoundAndUnknown()
        Dim client As New ObvoVia.PelvirioWebData.PelvirioWebData()
        Assert.Equal("British Airways", client.GetCarrierDecode("BA"))
        Assert.Equal("Holiday Inn", client.GetHotelChainDecode("HI", True))
        ' An unknown carrier code decodes to an empty string, not an error.
        Assert.Equal("", client.GetCarrierDecode("ZZ"))
        Assert.False(client.TrackTelMeFareFinder("ABC", "XYZ123", "GBP", 100.5D, 90D, 80D))
        Dim flightClassName As String = Nothing, cabinName As String = Nothing
        ' The two names come back through the by-reference arguments.
        client.GetFlightClassAndCabinName("BA", "J", flightClassName, cabinName)
        Assert.Equal("Business", flightClassName)
        Assert.Equal("Business Cabin", cabinName)
    End Sub

    <Fact>
    Public Sub AuthorisationRefused()
        Dim client As New ObvoVia.PelvirioWebData.PelvirioWebData()
        Assert.StartsWith("Not authorised", client.isPCCAuthorised("ABC", "PROD"))
        Assert.StartsWith("Not authorised", client.isPCCAuthorisedWithResponse("ABC", "PROD"))
    End Sub

    <Fact>
    Public Sub AsyncCallRaisesCompleted()
        Dim client As New ObvoVia.PelvirioWebData.PelvirioWebData()
        Dim done As New Threading.ManualResetEventSlim()
        Dim args As GetFlightClassAndCabinNameCompletedEventArgs = Nothing
        AddHandler client.GetFlightClassAndCabinNameCompleted, Sub(sender, e)
                                                                   args = e
                                                                   done.Set()
                                                               End Sub
        ' The output slots are passed as Nothing; results arrive in the event arguments, with
        ' "state" handed back as UserState.
        client.GetFlightClassAndCabinNameAsync("BA", "Y", Nothing, Nothing, "state")
        ' The bounded wait makes a missing Completed event fail the test instead of hanging it.
        Assert.True(done.Wait(TimeSpan.FromSeconds(20)))
        Assert.Null(args.Error)
        Assert.Equal("state", args.UserState)
        Assert.Equal("Economy", args.flightClassName)
        Assert.Equal("Economy Cabin", args.cabinName)
    End Sub
End Class
