' Wraps a remote SOAP service in a client class that calls its lookup operations and a few update
' operations. Each remote operation has a blocking method, which passes its arguments in order to
' the base class Invoke and casts the returned array, and a pair of Async methods. The Async
' methods call InvokeAsync with a callback created on first use; that callback raises the
' operation's Completed event with the results, error, cancel flag and caller state. The
' constructor loads the endpoint from the project settings. The shadowed Url and
' UseDefaultCredentials properties share one flag, so default credentials that were switched on
' only because the endpoint looked local are switched off again when the client moves to a
' non-local endpoint.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace PelvirioWebData
    
    ''' <summary>
    ''' SOAP client for the PelvirioWebData service. Every operation has a blocking method plus two
    ''' Async overloads that report through a Completed event. DebuggerStepThrough keeps the
    ''' debugger from stepping into these members, and DesignerCategory("code") makes Visual Studio
    ''' open the file as code rather than in a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PelvirioWebDataSoap", [Namespace]:="http://tempuri.org/PelvirioWebData/PelvirioWebData")>  _
    Public Class PelvirioWebData
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the delegate passed to InvokeAsync for GetFlightClassName. The Async overload
        ''' creates it on the first call and reuses it afterwards, so repeated calls do not allocate
        ''' a new delegate. Every OperationCompleted field below has the same role for its own
        ''' operation, and each is read and written only inside its matching Async method.
        ''' </summary>
        Private GetFlightClassNameOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Serves GetFlightClassAndCabinName. Its completion carries two output strings rather than
        ''' a single return value, so the event args built from it hold those two outputs in the
        ''' results array.
        ''' </summary>
        Private GetFlightClassAndCabinNameOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCarrierHostOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCarrierDecodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCarrierTicketingCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetEquipmentDecodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHotelChainDecodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCarVendorDecodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCarTypeDecodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTravelPortDecodedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCityPortDecodedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCityFromTravelPortDecodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCountryCodeFromTravelOrCityPortOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCountryThreeLetterCodeFromTravelOrCityPortOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListOfCurrencyCodesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private isPCCAuthorisedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private isPCCAuthorisedWithResponseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Serves TrackTelMeFareFinder, the one operation whose blocking method returns Boolean
        ''' rather than String or nothing.
        ''' </summary>
        Private TrackTelMeFareFinderOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateFlightClassNamesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateHostedCarriersOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False means the constructor turned default credentials on only because the endpoint
        ''' looked local, and in that state the Url setter may turn them off again. True means a
        ''' caller chose the setting, or the endpoint was not local at construction. It starts
        ''' False, the Boolean default, until the constructor assigns it.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            ' The base protocol object must exist before Url and credentials are assigned, so the
            ' base constructor runs first.
            MyBase.New
            ' Assigns through the shadowed Url setter rather than MyBase.Url, so that setter's
            ' credential rule also sees this first value. A non-empty settings value must be an
            ' absolute URI, because IsLocalFileSystemWebService parses it with the Uri
            ' constructor.
            Me.Url = Global.ObvoVia.My.MySettings.Default.ObvoVia_PelvirioWebData_PelvirioWebData
            ' For example, a settings URL on host localhost with port 8080 takes this branch. The
            ' same host on port 80, or any other host name, goes to the Else branch instead.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment runs through the shadowed UseDefaultCredentials setter, which
                ' also marks the flag as explicitly set. The next line must therefore come after
                ' it to undo that mark.
                Me.UseDefaultCredentials = true
                ' Leaving the flag False records that the credentials were switched on
                ' automatically, so a later move to a non-local Url can switch them back off.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the base UseDefaultCredentials value is left untouched.
                ' The flag becomes True, so later Url changes never alter credentials on their
                ' own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base Url only when the object is used through this class's type. Code
        ''' that holds the object as SoapHttpClientProtocol or another base type calls the base
        ''' setter and skips the credential rule below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the URL being replaced is local, credentials
                ' were turned on automatically, and the new URL is not local. Example: the current
                ' endpoint is localhost on port 8080, the flag is False and the new URL names
                ' another host, so all three are true and credentials are cleared. If a caller had
                ' set UseDefaultCredentials, the flag is True and nothing changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly rather than Me.UseDefaultCredentials, so the flag
                    ' stays False and the automatic state is kept. Going through the shadowed
                    ' setter would wrongly mark the choice as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new value is stored only after the check, because the check reads the
                ' outgoing URL through MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any assignment by a caller is remembered as explicit, even one that
        ''' repeats the current value, and from then on the Url setter stops touching credentials.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' After construction nothing in this class sets the flag back to False, so one
                ' explicit assignment turns off the automatic credential switching for the
                ' client's lifetime.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised from OnGetFlightClassNameOperationCompleted when a GetFlightClassNameAsync call
        ''' ends, whether it succeeded, failed or was cancelled. Every Completed event below pairs
        ''' the same way with its own Async method and callback. The blocking methods raise none of
        ''' them.
        ''' </summary>
        Public Event GetFlightClassNameCompleted As GetFlightClassNameCompletedEventHandler
        
        Public Event GetFlightClassAndCabinNameCompleted As GetFlightClassAndCabinNameCompletedEventHandler
        
        Public Event GetCarrierHostCompleted As GetCarrierHostCompletedEventHandler
        
        Public Event GetCarrierDecodeCompleted As GetCarrierDecodeCompletedEventHandler
        
        Public Event GetCarrierTicketingCodeCompleted As GetCarrierTicketingCodeCompletedEventHandler
        
        Public Event GetEquipmentDecodeCompleted As GetEquipmentDecodeCompletedEventHandler
        
        Public Event GetHotelChainDecodeCompleted As GetHotelChainDecodeCompletedEventHandler
        
        Public Event GetCarVendorDecodeCompleted As GetCarVendorDecodeCompletedEventHandler
        
        Public Event GetCarTypeDecodeCompleted As GetCarTypeDecodeCompletedEventHandler
        
        Public Event GetTravelPortDecodedCompleted As GetTravelPortDecodedCompletedEventHandler
        
        Public Event GetCityPortDecodedCompleted As GetCityPortDecodedCompletedEventHandler
        
        Public Event GetCityFromTravelPortDecodeCompleted As GetCityFromTravelPortDecodeCompletedEventHandler
        
        Public Event GetCountryCodeFromTravelOrCityPortCompleted As GetCountryCodeFromTravelOrCityPortCompletedEventHandler
        
        Public Event GetCountryThreeLetterCodeFromTravelOrCityPortCompleted As GetCountryThreeLetterCodeFromTravelOrCityPortCompletedEventHandler
        
        Public Event GetListOfCurrencyCodesCompleted As GetListOfCurrencyCodesCompletedEventHandler
        
        Public Event isPCCAuthorisedCompleted As isPCCAuthorisedCompletedEventHandler
        
        Public Event isPCCAuthorisedWithResponseCompleted As isPCCAuthorisedWithResponseCompletedEventHandler
        
        ''' <summary>
        ''' The blocking TrackTelMeFareFinder returns Boolean, so the first results element carried
        ''' to this event's handlers is a boxed Boolean rather than a String.
        ''' </summary>
        Public Event TrackTelMeFareFinderCompleted As TrackTelMeFareFinderCompletedEventHandler
        
        Public Event UpdateFlightClassNamesCompleted As UpdateFlightClassNamesCompletedEventHandler
        
        Public Event UpdateHostedCarriersCompleted As UpdateHostedCarriersCompletedEventHandler
        
        ''' <summary>
        ''' The first argument is the SOAPAction header value. Literal use with the Wrapped style
        ''' sends the arguments as child elements of one wrapper element named after the operation,
        ''' in the request namespace, and reads the reply from a matching response wrapper. The
        ''' element names come from the parameter names, so renaming a parameter changes the message
        ''' that is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetFlightClassName", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFlightClassName(ByVal Carrier As String, ByVal ClassIndicator As String) As String
            ' Invoke blocks the calling thread until the reply arrives or the base Timeout, 100
            ' seconds unless changed, runs out. It matches the array to this method's parameters
            ' by position. A SOAP fault surfaces here as a SoapException, and transport failures
            ' surface as a WebException.
            Dim results() As Object = Me.Invoke("GetFlightClassName", New Object() {Carrier, ClassIndicator})
            ' Element 0 is the operation's return value. Later elements would hold ByRef outputs,
            ' but this operation has none.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards Nothing as userState, so handlers see Nothing in UserState and cannot tell
        ''' concurrent calls apart by it. Pass a distinct object through the longer overload when
        ''' that matters.
        ''' </summary>
        Public Overloads Sub GetFlightClassNameAsync(ByVal Carrier As String, ByVal ClassIndicator As String)
            Me.GetFlightClassNameAsync(Carrier, ClassIndicator, Nothing)
        End Sub
        
        Public Overloads Sub GetFlightClassNameAsync(ByVal Carrier As String, ByVal ClassIndicator As String, ByVal userState As Object)
            ' The delegate is bound to this instance's callback and created only on the first
            ' asynchronous call of this operation.
            If (Me.GetFlightClassNameOperationCompleted Is Nothing) Then
                Me.GetFlightClassNameOperationCompleted = AddressOf Me.OnGetFlightClassNameOperationCompleted
            End If
            ' InvokeAsync returns at once while the request runs in the background. The callback
            ' is posted to the synchronization context captured when this call started, so a call
            ' started on a UI thread completes on that UI thread.
            Me.InvokeAsync("GetFlightClassName", New Object() {Carrier, ClassIndicator}, Me.GetFlightClassNameOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Takes Object because SendOrPostCallback has a single Object parameter. The base class
        ''' passes its InvokeCompletedEventArgs through it.
        ''' </summary>
        Private Sub OnGetFlightClassNameOperationCompleted(ByVal arg As Object)
            ' GetFlightClassNameCompletedEvent is the hidden delegate field that Visual Basic
            ' creates for the event. Checking it skips building the args when no handler is
            ' attached, and the completed call is then simply dropped.
            If (Not (Me.GetFlightClassNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed even when Error is set or Cancelled is True, so handlers
                ' should check those two before reading any result. UserState is whatever object
                ' the caller passed to the Async overload.
                RaiseEvent GetFlightClassNameCompleted(Me, New GetFlightClassNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetFlightClassAndCabinName", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Overloads Sub GetFlightClassAndCabinName(ByVal Carrier As String, ByVal ClassIndicator As String, ByRef flightClassName As String, ByRef cabinName As String)
            ' The current values of both ByRef strings are sent in the request as well, because
            ' Invoke serializes every element of the argument array. Callers usually pass empty or
            ' Nothing strings here.
            Dim results() As Object = Me.Invoke("GetFlightClassAndCabinName", New Object() {Carrier, ClassIndicator, flightClassName, cabinName})
            ' A Sub has no return value, so the outputs start at index 0 in parameter order: index
            ' 0 fills flightClassName and index 1 fills cabinName. Reordering those parameters
            ' would swap the values assigned.
            flightClassName = CType(results(0),String)
            cabinName = CType(results(1),String)
        End Sub
        
        ''' <summary>
        ''' Unlike the blocking version, these parameters are ByVal. The caller's variables are
        ''' never updated, and the two output strings reach the caller only through the Completed
        ''' event's results.
        ''' </summary>
        Public Overloads Sub GetFlightClassAndCabinNameAsync(ByVal Carrier As String, ByVal ClassIndicator As String, ByVal flightClassName As String, ByVal cabinName As String)
            Me.GetFlightClassAndCabinNameAsync(Carrier, ClassIndicator, flightClassName, cabinName, Nothing)
        End Sub
        
        Public Overloads Sub GetFlightClassAndCabinNameAsync(ByVal Carrier As String, ByVal ClassIndicator As String, ByVal flightClassName As String, ByVal cabinName As String, ByVal userState As Object)
            If (Me.GetFlightClassAndCabinNameOperationCompleted Is Nothing) Then
                Me.GetFlightClassAndCabinNameOperationCompleted = AddressOf Me.OnGetFlightClassAndCabinNameOperationCompleted
            End If
            Me.InvokeAsync("GetFlightClassAndCabinName", New Object() {Carrier, ClassIndicator, flightClassName, cabinName}, Me.GetFlightClassAndCabinNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFlightClassAndCabinNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFlightClassAndCabinNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFlightClassAndCabinNameCompleted(Me, New GetFlightClassAndCabinNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetCarrierHost", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCarrierHost(ByVal Carrier As String) As String
            ' A one-element argument array, sent as a single child element named Carrier.
            Dim results() As Object = Me.Invoke("GetCarrierHost", New Object() {Carrier})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCarrierHostAsync(ByVal Carrier As String)
            Me.GetCarrierHostAsync(Carrier, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState given here comes back unchanged in the Completed event. It is also the key
        ''' that CancelAsync uses to find this pending call.
        ''' </summary>
        Public Overloads Sub GetCarrierHostAsync(ByVal Carrier As String, ByVal userState As Object)
            If (Me.GetCarrierHostOperationCompleted Is Nothing) Then
                Me.GetCarrierHostOperationCompleted = AddressOf Me.OnGetCarrierHostOperationCompleted
            End If
            ' The operation name string lets the base class find the attributed GetCarrierHost
            ' method on this class, and with it the message layout. It must equal that method's
            ' name, so renaming the method without changing these strings breaks both the blocking
            ' and the asynchronous path.
            Me.InvokeAsync("GetCarrierHost", New Object() {Carrier}, Me.GetCarrierHostOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' When the Async call was started on a UI thread, this callback runs back on that thread,
        ''' so handlers may update controls directly without marshalling.
        ''' </summary>
        Private Sub OnGetCarrierHostOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCarrierHostCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCarrierHostCompleted(Me, New GetCarrierHostCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetCarrierDecode", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCarrierDecode(ByVal Carrier As String) As String
            ' Nothing here caches results, so each call makes a fresh round trip to the service,
            ' even for a Carrier value that was just looked up.
            Dim results() As Object = Me.Invoke("GetCarrierDecode", New Object() {Carrier})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCarrierDecodeAsync(ByVal Carrier As String)
            Me.GetCarrierDecodeAsync(Carrier, Nothing)
        End Sub
        
        Public Overloads Sub GetCarrierDecodeAsync(ByVal Carrier As String, ByVal userState As Object)
            If (Me.GetCarrierDecodeOperationCompleted Is Nothing) Then
                Me.GetCarrierDecodeOperationCompleted = AddressOf Me.OnGetCarrierDecodeOperationCompleted
            End If
            Me.InvokeAsync("GetCarrierDecode", New Object() {Carrier}, Me.GetCarrierDecodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCarrierDecodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCarrierDecodeCompletedEvent) Is Nothing) Then
                ' The CType cast relies on the base class handing this callback an
                ' InvokeCompletedEventArgs, which is the type InvokeAsync passes to its completion
                ' delegate.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCarrierDecodeCompleted(Me, New GetCarrierDecodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetCarrierTicketingCode", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCarrierTicketingCode(ByVal Carrier As String) As String
            ' The returned text is passed to the caller as it arrives. No trimming, validation or
            ' format check is applied in this client.
            Dim results() As Object = Me.Invoke("GetCarrierTicketingCode", New Object() {Carrier})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCarrierTicketingCodeAsync(ByVal Carrier As String)
            Me.GetCarrierTicketingCodeAsync(Carrier, Nothing)
        End Sub
        
        Public Overloads Sub GetCarrierTicketingCodeAsync(ByVal Carrier As String, ByVal userState As Object)
            If (Me.GetCarrierTicketingCodeOperationCompleted Is Nothing) Then
                Me.GetCarrierTicketingCodeOperationCompleted = AddressOf Me.OnGetCarrierTicketingCodeOperationCompleted
            End If
            Me.InvokeAsync("GetCarrierTicketingCode", New Object() {Carrier}, Me.GetCarrierTicketingCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCarrierTicketingCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCarrierTicketingCodeCompletedEvent) Is Nothing) Then
                ' Any exception from the request, such as a SoapException for a fault, arrives in
                ' invokeArgs.Error instead of being thrown here. Faults on the asynchronous path
                ' therefore reach callers only through the event.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCarrierTicketingCodeCompleted(Me, New GetCarrierTicketingCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetEquipmentDecode", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEquipmentDecode(ByVal Code As String) As String
            ' The parameter is named Code, so the request element is Code. XML names are
            ' case-sensitive, and this differs from the lower-case code used by the country
            ' operations below.
            Dim results() As Object = Me.Invoke("GetEquipmentDecode", New Object() {Code})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetEquipmentDecodeAsync(ByVal Code As String)
            Me.GetEquipmentDecodeAsync(Code, Nothing)
        End Sub
        
        Public Overloads Sub GetEquipmentDecodeAsync(ByVal Code As String, ByVal userState As Object)
            If (Me.GetEquipmentDecodeOperationCompleted Is Nothing) Then
                Me.GetEquipmentDecodeOperationCompleted = AddressOf Me.OnGetEquipmentDecodeOperationCompleted
            End If
            Me.InvokeAsync("GetEquipmentDecode", New Object() {Code}, Me.GetEquipmentDecodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetEquipmentDecodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEquipmentDecodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEquipmentDecodeCompleted(Me, New GetEquipmentDecodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetHotelChainDecode", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHotelChainDecode(ByVal Code As String, ByVal LongName As Boolean) As String
            ' LongName is boxed into the Object array and serialized as an XML boolean, true or
            ' false. The service receives that flag together with the code in a single request.
            Dim results() As Object = Me.Invoke("GetHotelChainDecode", New Object() {Code, LongName})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetHotelChainDecodeAsync(ByVal Code As String, ByVal LongName As Boolean)
            Me.GetHotelChainDecodeAsync(Code, LongName, Nothing)
        End Sub
        
        Public Overloads Sub GetHotelChainDecodeAsync(ByVal Code As String, ByVal LongName As Boolean, ByVal userState As Object)
            If (Me.GetHotelChainDecodeOperationCompleted Is Nothing) Then
                Me.GetHotelChainDecodeOperationCompleted = AddressOf Me.OnGetHotelChainDecodeOperationCompleted
            End If
            ' The boxed Boolean is captured in the array at the time of the call, so changing the
            ' caller's variable afterwards does not affect the request already started.
            Me.InvokeAsync("GetHotelChainDecode", New Object() {Code, LongName}, Me.GetHotelChainDecodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetHotelChainDecodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHotelChainDecodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHotelChainDecodeCompleted(Me, New GetHotelChainDecodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetCarVendorDecode", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCarVendorDecode(ByVal Code As String, ByVal LongName As Boolean) As String
            ' Same message shape as GetHotelChainDecode, a string followed by a boolean, but under
            ' its own operation name and SOAPAction, so the two cannot be interchanged.
            Dim results() As Object = Me.Invoke("GetCarVendorDecode", New Object() {Code, LongName})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCarVendorDecodeAsync(ByVal Code As String, ByVal LongName As Boolean)
            Me.GetCarVendorDecodeAsync(Code, LongName, Nothing)
        End Sub
        
        Public Overloads Sub GetCarVendorDecodeAsync(ByVal Code As String, ByVal LongName As Boolean, ByVal userState As Object)
            If (Me.GetCarVendorDecodeOperationCompleted Is Nothing) Then
                Me.GetCarVendorDecodeOperationCompleted = AddressOf Me.OnGetCarVendorDecodeOperationCompleted
            End If
            Me.InvokeAsync("GetCarVendorDecode", New Object() {Code, LongName}, Me.GetCarVendorDecodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCarVendorDecodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCarVendorDecodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCarVendorDecodeCompleted(Me, New GetCarVendorDecodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetCarTypeDecode", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCarTypeDecode(ByVal Code As String, ByVal Type As String) As String
            ' Two strings are sent in the order Code then Type. Type is just a parameter name
            ' here, so the second element is literally named Type.
            Dim results() As Object = Me.Invoke("GetCarTypeDecode", New Object() {Code, Type})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCarTypeDecodeAsync(ByVal Code As String, ByVal Type As String)
            Me.GetCarTypeDecodeAsync(Code, Type, Nothing)
        End Sub
        
        Public Overloads Sub GetCarTypeDecodeAsync(ByVal Code As String, ByVal Type As String, ByVal userState As Object)
            If (Me.GetCarTypeDecodeOperationCompleted Is Nothing) Then
                Me.GetCarTypeDecodeOperationCompleted = AddressOf Me.OnGetCarTypeDecodeOperationCompleted
            End If
            ' Both strings are placed in the array in the same order as in the blocking call,
            ' which keeps the wrapper element layout identical on both paths.
            Me.InvokeAsync("GetCarTypeDecode", New Object() {Code, Type}, Me.GetCarTypeDecodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCarTypeDecodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCarTypeDecodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCarTypeDecodeCompleted(Me, New GetCarTypeDecodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetTravelPortDecoded", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTravelPortDecoded(ByVal Code As String) As String
            ' Returns the service's decoded text for the code as a single String. An unknown code
            ' gives whatever string the service chooses to send back.
            Dim results() As Object = Me.Invoke("GetTravelPortDecoded", New Object() {Code})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetTravelPortDecodedAsync(ByVal Code As String)
            Me.GetTravelPortDecodedAsync(Code, Nothing)
        End Sub
        
        Public Overloads Sub GetTravelPortDecodedAsync(ByVal Code As String, ByVal userState As Object)
            If (Me.GetTravelPortDecodedOperationCompleted Is Nothing) Then
                Me.GetTravelPortDecodedOperationCompleted = AddressOf Me.OnGetTravelPortDecodedOperationCompleted
            End If
            ' Calls that overlap each need their own userState if handlers must match each result
            ' to its request, because the shared callback cannot otherwise tell them apart.
            Me.InvokeAsync("GetTravelPortDecoded", New Object() {Code}, Me.GetTravelPortDecodedOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTravelPortDecodedOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTravelPortDecodedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTravelPortDecodedCompleted(Me, New GetTravelPortDecodedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetCityPortDecoded", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCityPortDecoded(ByVal Code As String) As String
            ' Same single-string request and reply shape as GetTravelPortDecoded, but a distinct
            ' operation on the service.
            Dim results() As Object = Me.Invoke("GetCityPortDecoded", New Object() {Code})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCityPortDecodedAsync(ByVal Code As String)
            Me.GetCityPortDecodedAsync(Code, Nothing)
        End Sub
        
        Public Overloads Sub GetCityPortDecodedAsync(ByVal Code As String, ByVal userState As Object)
            If (Me.GetCityPortDecodedOperationCompleted Is Nothing) Then
                Me.GetCityPortDecodedOperationCompleted = AddressOf Me.OnGetCityPortDecodedOperationCompleted
            End If
            Me.InvokeAsync("GetCityPortDecoded", New Object() {Code}, Me.GetCityPortDecodedOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCityPortDecodedOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCityPortDecodedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCityPortDecodedCompleted(Me, New GetCityPortDecodedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetCityFromTravelPortDecode", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCityFromTravelPortDecode(ByVal Code As String) As String
            ' The request again holds one element named Code. Only the operation name differs from
            ' the two port lookups above.
            Dim results() As Object = Me.Invoke("GetCityFromTravelPortDecode", New Object() {Code})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCityFromTravelPortDecodeAsync(ByVal Code As String)
            Me.GetCityFromTravelPortDecodeAsync(Code, Nothing)
        End Sub
        
        Public Overloads Sub GetCityFromTravelPortDecodeAsync(ByVal Code As String, ByVal userState As Object)
            If (Me.GetCityFromTravelPortDecodeOperationCompleted Is Nothing) Then
                Me.GetCityFromTravelPortDecodeOperationCompleted = AddressOf Me.OnGetCityFromTravelPortDecodeOperationCompleted
            End If
            Me.InvokeAsync("GetCityFromTravelPortDecode", New Object() {Code}, Me.GetCityFromTravelPortDecodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCityFromTravelPortDecodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCityFromTravelPortDecodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCityFromTravelPortDecodeCompleted(Me, New GetCityFromTravelPortDecodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action string is split across two lines with &amp; and a line continuation. The two
        ''' constants join at compile time, and the empty second piece adds nothing to the header
        ''' value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetCountryCodeFromTravelOrCityPort"& _ 
            "", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCountryCodeFromTravelOrCityPort(ByVal code As String) As String
            ' The parameter is lower-case code, and the element sent is named code. Since XML
            ' names are case-sensitive, this case is part of the contract with the service.
            Dim results() As Object = Me.Invoke("GetCountryCodeFromTravelOrCityPort", New Object() {code})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCountryCodeFromTravelOrCityPortAsync(ByVal code As String)
            Me.GetCountryCodeFromTravelOrCityPortAsync(code, Nothing)
        End Sub
        
        Public Overloads Sub GetCountryCodeFromTravelOrCityPortAsync(ByVal code As String, ByVal userState As Object)
            If (Me.GetCountryCodeFromTravelOrCityPortOperationCompleted Is Nothing) Then
                Me.GetCountryCodeFromTravelOrCityPortOperationCompleted = AddressOf Me.OnGetCountryCodeFromTravelOrCityPortOperationCompleted
            End If
            Me.InvokeAsync("GetCountryCodeFromTravelOrCityPort", New Object() {code}, Me.GetCountryCodeFromTravelOrCityPortOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCountryCodeFromTravelOrCityPortOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCountryCodeFromTravelOrCityPortCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCountryCodeFromTravelOrCityPortCompleted(Me, New GetCountryCodeFromTravelOrCityPortCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Here the line split falls inside the operation name, so when editing, the joined
        ''' SOAPAction must still read as the single unbroken name used in the Invoke calls below.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetCountryThreeLetterCodeFromTravel"& _ 
            "OrCityPort", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCountryThreeLetterCodeFromTravelOrCityPort(ByVal code As String) As String
            ' Same request shape as GetCountryCodeFromTravelOrCityPort, but a separate operation
            ' whose result reaches the caller through its own String return value.
            Dim results() As Object = Me.Invoke("GetCountryThreeLetterCodeFromTravelOrCityPort", New Object() {code})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCountryThreeLetterCodeFromTravelOrCityPortAsync(ByVal code As String)
            Me.GetCountryThreeLetterCodeFromTravelOrCityPortAsync(code, Nothing)
        End Sub
        
        Public Overloads Sub GetCountryThreeLetterCodeFromTravelOrCityPortAsync(ByVal code As String, ByVal userState As Object)
            If (Me.GetCountryThreeLetterCodeFromTravelOrCityPortOperationCompleted Is Nothing) Then
                Me.GetCountryThreeLetterCodeFromTravelOrCityPortOperationCompleted = AddressOf Me.OnGetCountryThreeLetterCodeFromTravelOrCityPortOperationCompleted
            End If
            Me.InvokeAsync("GetCountryThreeLetterCodeFromTravelOrCityPort", New Object() {code}, Me.GetCountryThreeLetterCodeFromTravelOrCityPortOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCountryThreeLetterCodeFromTravelOrCityPortOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCountryThreeLetterCodeFromTravelOrCityPortCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCountryThreeLetterCodeFromTravelOrCityPortCompleted(Me, New GetCountryThreeLetterCodeFromTravelOrCityPortCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/GetListOfCurrencyCodes", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListOfCurrencyCodes() As String
            ' New Object(-1) {} is a zero-length array, because -1 is the upper bound. The request
            ' wrapper is therefore sent with no child elements.
            Dim results() As Object = Me.Invoke("GetListOfCurrencyCodes", New Object(-1) {})
            ' The whole list comes back as one String. Any separators or markup inside it belong
            ' to the service's format, which this client does not parse.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetListOfCurrencyCodesAsync()
            Me.GetListOfCurrencyCodesAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetListOfCurrencyCodesAsync(ByVal userState As Object)
            If (Me.GetListOfCurrencyCodesOperationCompleted Is Nothing) Then
                Me.GetListOfCurrencyCodesOperationCompleted = AddressOf Me.OnGetListOfCurrencyCodesOperationCompleted
            End If
            ' A fresh empty array is passed on each call, matching the blocking version's empty
            ' request.
            Me.InvokeAsync("GetListOfCurrencyCodes", New Object(-1) {}, Me.GetListOfCurrencyCodesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListOfCurrencyCodesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListOfCurrencyCodesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListOfCurrencyCodesCompleted(Me, New GetListOfCurrencyCodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/isPCCAuthorised", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function isPCCAuthorised(ByVal pcc As String, ByVal product As String) As String
            ' The answer is returned as a String without any conversion to Boolean, so callers
            ' must interpret the text themselves.
            Dim results() As Object = Me.Invoke("isPCCAuthorised", New Object() {pcc, product})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub isPCCAuthorisedAsync(ByVal pcc As String, ByVal product As String)
            Me.isPCCAuthorisedAsync(pcc, product, Nothing)
        End Sub
        
        Public Overloads Sub isPCCAuthorisedAsync(ByVal pcc As String, ByVal product As String, ByVal userState As Object)
            If (Me.isPCCAuthorisedOperationCompleted Is Nothing) Then
                Me.isPCCAuthorisedOperationCompleted = AddressOf Me.OnisPCCAuthorisedOperationCompleted
            End If
            Me.InvokeAsync("isPCCAuthorised", New Object() {pcc, product}, Me.isPCCAuthorisedOperationCompleted, userState)
        End Sub
        
        Private Sub OnisPCCAuthorisedOperationCompleted(ByVal arg As Object)
            If (Not (Me.isPCCAuthorisedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent isPCCAuthorisedCompleted(Me, New isPCCAuthorisedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/isPCCAuthorisedWithResponse", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function isPCCAuthorisedWithResponse(ByVal pcc As String, ByVal product As String) As String
            ' Same two-string request as isPCCAuthorised, sent under a different operation name.
            ' It returns the service's text in the same unparsed way.
            Dim results() As Object = Me.Invoke("isPCCAuthorisedWithResponse", New Object() {pcc, product})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub isPCCAuthorisedWithResponseAsync(ByVal pcc As String, ByVal product As String)
            Me.isPCCAuthorisedWithResponseAsync(pcc, product, Nothing)
        End Sub
        
        Public Overloads Sub isPCCAuthorisedWithResponseAsync(ByVal pcc As String, ByVal product As String, ByVal userState As Object)
            If (Me.isPCCAuthorisedWithResponseOperationCompleted Is Nothing) Then
                Me.isPCCAuthorisedWithResponseOperationCompleted = AddressOf Me.OnisPCCAuthorisedWithResponseOperationCompleted
            End If
            Me.InvokeAsync("isPCCAuthorisedWithResponse", New Object() {pcc, product}, Me.isPCCAuthorisedWithResponseOperationCompleted, userState)
        End Sub
        
        Private Sub OnisPCCAuthorisedWithResponseOperationCompleted(ByVal arg As Object)
            If (Not (Me.isPCCAuthorisedWithResponseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent isPCCAuthorisedWithResponseCompleted(Me, New isPCCAuthorisedWithResponseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/TrackTelMeFareFinder", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrackTelMeFareFinder(ByVal pcc As String, ByVal recloc As String, ByVal currency As String, ByVal storedFare As Decimal, ByVal bestFareSameFlight As Decimal, ByVal bestFareSameDay As Decimal) As Boolean
            ' The three Decimal values are boxed and serialized by XmlSerializer in
            ' culture-invariant form, so the local decimal separator does not affect the request.
            Dim results() As Object = Me.Invoke("TrackTelMeFareFinder", New Object() {pcc, recloc, currency, storedFare, bestFareSameFlight, bestFareSameDay})
            ' After deserialization, element 0 holds a boxed Boolean, and CType unboxes it. The
            ' value is whatever the service reported, not a transport status.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub TrackTelMeFareFinderAsync(ByVal pcc As String, ByVal recloc As String, ByVal currency As String, ByVal storedFare As Decimal, ByVal bestFareSameFlight As Decimal, ByVal bestFareSameDay As Decimal)
            Me.TrackTelMeFareFinderAsync(pcc, recloc, currency, storedFare, bestFareSameFlight, bestFareSameDay, Nothing)
        End Sub
        
        ''' <summary>
        ''' The Decimal arguments are boxed when the array is built, so the values sent are fixed at
        ''' the time of the call.
        ''' </summary>
        Public Overloads Sub TrackTelMeFareFinderAsync(ByVal pcc As String, ByVal recloc As String, ByVal currency As String, ByVal storedFare As Decimal, ByVal bestFareSameFlight As Decimal, ByVal bestFareSameDay As Decimal, ByVal userState As Object)
            If (Me.TrackTelMeFareFinderOperationCompleted Is Nothing) Then
                Me.TrackTelMeFareFinderOperationCompleted = AddressOf Me.OnTrackTelMeFareFinderOperationCompleted
            End If
            Me.InvokeAsync("TrackTelMeFareFinder", New Object() {pcc, recloc, currency, storedFare, bestFareSameFlight, bestFareSameDay}, Me.TrackTelMeFareFinderOperationCompleted, userState)
        End Sub
        
        Private Sub OnTrackTelMeFareFinderOperationCompleted(ByVal arg As Object)
            If (Not (Me.TrackTelMeFareFinderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TrackTelMeFareFinderCompleted(Me, New TrackTelMeFareFinderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/UpdateFlightClassNames", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateFlightClassNames(ByVal xml As String) As String
            ' xml travels as an ordinary string element, so XmlSerializer escapes markup
            ' characters (a less-than sign becomes an entity) instead of embedding the caller's
            ' elements in the SOAP body.
            Dim results() As Object = Me.Invoke("UpdateFlightClassNames", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub UpdateFlightClassNamesAsync(ByVal xml As String)
            Me.UpdateFlightClassNamesAsync(xml, Nothing)
        End Sub
        
        Public Overloads Sub UpdateFlightClassNamesAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.UpdateFlightClassNamesOperationCompleted Is Nothing) Then
                Me.UpdateFlightClassNamesOperationCompleted = AddressOf Me.OnUpdateFlightClassNamesOperationCompleted
            End If
            ' The full XML text is copied into the request at call time. The reply String arrives
            ' later through UpdateFlightClassNamesCompleted.
            Me.InvokeAsync("UpdateFlightClassNames", New Object() {xml}, Me.UpdateFlightClassNamesOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateFlightClassNamesOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateFlightClassNamesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateFlightClassNamesCompleted(Me, New UpdateFlightClassNamesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PelvirioWebData/PelvirioWebData/UpdateHostedCarriers", RequestNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", ResponseNamespace:="http://tempuri.org/PelvirioWebData/PelvirioWebData", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateHostedCarriers(ByVal xml As String) As String
            ' Same escaped-string handling as UpdateFlightClassNames. The XML content is not
            ' checked on the client, so malformed text is reported only by whatever the service
            ' returns.
            Dim results() As Object = Me.Invoke("UpdateHostedCarriers", New Object() {xml})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub UpdateHostedCarriersAsync(ByVal xml As String)
            Me.UpdateHostedCarriersAsync(xml, Nothing)
        End Sub
        
        Public Overloads Sub UpdateHostedCarriersAsync(ByVal xml As String, ByVal userState As Object)
            If (Me.UpdateHostedCarriersOperationCompleted Is Nothing) Then
                Me.UpdateHostedCarriersOperationCompleted = AddressOf Me.OnUpdateHostedCarriersOperationCompleted
            End If
            ' Like every Async method here, this overload starts the request and returns at once.
            ' A caller that needs the reply must handle UpdateHostedCarriersCompleted.
            Me.InvokeAsync("UpdateHostedCarriers", New Object() {xml}, Me.UpdateHostedCarriersOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateHostedCarriersOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateHostedCarriersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateHostedCarriersCompleted(Me, New UpdateHostedCarriersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows makes CancelAsync available on this class's type. The base call aborts only the
        ''' pending call that was started with the same userState object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' A cancelled call still completes through its normal callback, with Cancelled True in
            ' the args. Handlers therefore see cancellations as well as results and errors.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or String.Empty counts as not local, so an unset endpoint never switches
            ' default credentials on or off.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Any other value must be an absolute URI. If it is not, the Uri constructor throws
            ' UriFormatException, which reaches whoever built the client or assigned Url.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both tests must pass: the port must be 1024 or higher, and the host must be
            ' localhost, ignoring case. Example: port 8080 on LocalHost gives True; port 80 on
            ' localhost gives False; port 8080 on a numeric loopback address gives False, because
            ' only the host name text is compared. A URL without an explicit port reports its
            ' scheme's default port, such as 80 for http.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
