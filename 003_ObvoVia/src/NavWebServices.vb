Imports System.Collections.Generic
Imports System.Web.Services.Protocols
Imports Microsoft.VisualBasic
Imports PelvirioSOASharedModels.EncodeDecode
Imports PelvirioSOASharedModels
Imports PelvirioSOASharedModels.Authorisation
Public Class NavWebServices

    ''' <summary>
    ''' Process-wide cache from city code to two-letter country code. It is created on first lookup
    ''' and shared by every caller.
    ''' </summary>
    Private Shared Property _countryCodeFromIATACode As Dictionary(Of String, String)
    Private Shared ReadOnly countryCodeLock As New Object

    ''' <summary>
    ''' This method calls the SOA service to get the Country code based on IATA Code.
    ''' </summary>
    ''' <param name="IATACode">Travel Terminal city code</param>
    ''' <returns>Country codes</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCountryCodeWebApi(ByVal IATACode As String) As String

        ' Null or empty input returns empty without calling the service or touching the cache.
        If String.IsNullOrEmpty(IATACode) Then
            Return String.Empty
        End If

        ' One caller at a time looks up and fills the shared cache.
        SyncLock countryCodeLock
            If _countryCodeFromIATACode Is Nothing Then
                _countryCodeFromIATACode = New Dictionary(Of String, String)
            End If

            ' Keys use the default case-sensitive comparer, so "bom" and "BOM" are looked up and
            ' cached separately.
            If (_countryCodeFromIATACode.ContainsKey(IATACode)) Then
                Return _countryCodeFromIATACode(IATACode)
            End If

            Dim iataInfo As IATAInfoRespDto = Pelvirio.ApplicationFramework.Shared.WebApiServices.Decoders.GetIATAInfoFromIATACode(IATACode)
            ' Once stored, the result is served from the cache for the life of the process.
            _countryCodeFromIATACode.Add(IATACode, iataInfo.CountryCodeTwoLetter)
            Return iataInfo.CountryCodeTwoLetter
        End SyncLock

    End Function


#Region "Authorisation"

    ''' <summary>
    ''' This method call multiPCC service to check PCC is authorised with particular product.
    ''' </summary>
    ''' <param name="CurrentPCC">Login PCC</param>
    ''' <param name="OwningPCC">Owing PCC</param>
    ''' <param name="SONCity">SON city whether it BOM or QSB</param>
    ''' <param name="prodCode">Product code i.e. FSU</param>
    ''' <param name="HostGDS">HostGDS code</param>
    ''' <param name="LatestVersion">According to product enhancement for a SON, Version will vary.</param>
    ''' <returns> Returns multiPCCAuthorisation status Valid / InValid </returns>
    ''' <remarks>Returns latest version of currently authorised product with owning PCC</remarks>
    Public Shared Function CheckAuthorisationMultiPCCWebApi(ByVal CurrentPCC As String, ByVal OwningPCC As String, ByVal SONCity As String, _
                                                  ByVal prodCode As String, ByVal HostGDS As String, ByRef LatestVersion As String) As String
        'If PCC's are going to 4 digit with a leading zero then it need to be converted to 3 digit 
        If CurrentPCC.Length = 4 And CurrentPCC.StartsWith("0") Then
            ' Only a four-character code with a leading zero is shortened, e.g. "0ABC" becomes
            ' "ABC". "00ABC" stays as it is.
            CurrentPCC = CurrentPCC.Substring(1, CurrentPCC.Length - 1)
        End If
        If OwningPCC.Length = 4 And OwningPCC.StartsWith("0") Then
            OwningPCC = OwningPCC.Substring(1, OwningPCC.Length - 1)
        End If

        'Flow changed to first check authorization for the owning PCC and then 
        'if requesting PCC is different than owning PCC then call multiPCC
        'for authorization status for that Requesting PCC and Owning PCC pair.
        Dim multiPCCString As String = String.Format("{0}-{1}", CurrentPCC, OwningPCC)
        'Added for QSB SON City - Pass only OwningPCC and not multipcc format.
        If SONCity = "QSB" Then
            ' For QSB the current PCC is ignored, e.g. owning "XYZ" gives "QSB-XYZ".
            multiPCCString = String.Format("QSB-{0}", OwningPCC)
        End If
        ' The owning PCC is checked first. LatestVersion is set by this call, and set again by the
        ' pair call if that one runs.
        Dim isAuthorisedForOwningPCC As String = CheckAuthorisationWebApi(OwningPCC, HostGDS, prodCode, LatestVersion)
        ' Exact, case-sensitive match. Any other message, including an error text, counts as not
        ' valid.
        If isAuthorisedForOwningPCC = "Valid" Then
            Return isAuthorisedForOwningPCC
            'check for the multiPCC when SON city is QSB or currentPCC and owningPCC are different
        ElseIf SONCity = "QSB" Or (CurrentPCC <> OwningPCC) Then
            ' The pair string, e.g. "ABC-XYZ", was built from the already-shortened codes.
            Return CheckAuthorisationWebApi(multiPCCString, HostGDS, prodCode, LatestVersion)
        Else
            Return isAuthorisedForOwningPCC
        End If
    End Function

    ''' <summary>
    ''' This method call multiPCC service to check PCC is authorised with particular product.
    ''' </summary>
    ''' <param name="PCCString">Login PCC or Multiple PCC string</param>
    ''' <param name="prodCode">Product code i.e. FSU</param>
    ''' <param name="HostGDS">HostGDS code</param>
    ''' <param name="latestVersion">According to product enhancement for a SON, Version will vary.</param>
    ''' <returns> Returns multiPCCAuthorisation status Valid / InValid </returns>
    ''' <remarks>Returns latest version of currently authorised product with Login or Owning PCC</remarks>
    Private Shared Function CheckAuthorisationWebApi(ByVal PCCString As String, ByVal HostGDS As String, ByVal prodCode As String, ByRef latestVersion As String) As String
        Try

            'If PCC's are going to 4 digit with a leading zero then it need to be converted to 3 digit 
            If PCCString.Length = 4 And PCCString.StartsWith("0") Then
                PCCString = PCCString.Substring(1, PCCString.Length - 1)
            End If
            Dim authorisationRespDto As AuthorisationRespDto = Pelvirio.ApplicationFramework.Shared.WebApiServices.ProductAuthorisation.IsPCCAuthorisedWithDetails(prodCode, PCCString, HostGDS)
            latestVersion = authorisationRespDto.LatestVersion
            Return authorisationRespDto.Message
        Catch ex As Exception
            ' The exception text is returned as the status, and latestVersion keeps its incoming
            ' value if the call failed.
            Return ex.Message
        End Try
    End Function


#End Region


End Class
