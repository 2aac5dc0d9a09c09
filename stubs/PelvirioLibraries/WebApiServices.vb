' Stand-in for the maker's web API client (Pelvirio.ApplicationFramework.Shared.WebApiServices).
' ProductAuthorisation stands in for the licence server and always refuses. Decoders looks IATA
' codes up in iata.csv beside this assembly's own file (its CodeBase, also when it runs shadow-copied).
Imports PelvirioSOASharedModels.Authorisation
Imports PelvirioSOASharedModels.EncodeDecode

Namespace Pelvirio.ApplicationFramework.Shared.WebApiServices

    Public Class ProductAuthorisation
        Public Shared Function IsPCCAuthorisedWithDetails(ByVal prodCode As String, ByVal pcc As String, ByVal hostGDS As String) As AuthorisationRespDto
            Return New AuthorisationRespDto With {.Message = String.Format("Not authorised: {0} for {1} on {2}", pcc, prodCode, hostGDS), .LatestVersion = String.Empty}
        End Function
    End Class

    Public Class Decoders
        Private Shared countries As Dictionary(Of String, String)

        ''' <summary>
        ''' An unknown code gives an empty country.
        ''' </summary>
        Public Shared Function GetIATAInfoFromIATACode(ByVal iataCode As String) As IATAInfoRespDto
            If countries Is Nothing Then
                Dim dataFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Decoders).Assembly.CodeBase).LocalPath), "iata.csv")
                countries = IO.File.ReadAllLines(dataFile).Skip(1).Select(Function(line) line.Split(","c)).ToDictionary(Function(f) f(0), Function(f) f(1))
            End If
            Dim country As String = String.Empty
            countries.TryGetValue(iataCode.ToUpperInvariant(), country)
            Return New IATAInfoRespDto With {.CountryCodeTwoLetter = If(country, String.Empty)}
        End Function
    End Class
End Namespace
