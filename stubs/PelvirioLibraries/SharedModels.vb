' Stand-in for the maker's shared web API models (PelvirioSOASharedModels): the fields 003 reads.
Namespace PelvirioSOASharedModels.Authorisation
    Public Class AuthorisationRespDto
        Public Property Message As String
        Public Property LatestVersion As String
    End Class
End Namespace

Namespace PelvirioSOASharedModels.EncodeDecode
    Public Class IATAInfoRespDto
        Public Property CountryCodeTwoLetter As String
    End Class
End Namespace
