' Stand-in for the client of the maker's licence server. The server cannot be had here, so this
' client refuses every checkout and reports every product as not licensed, always. No setting, key
' or test switch makes it grant.

''' <summary>
''' The result of a licence checkout.
''' </summary>
Public Enum SolvofenLicenseCheckOutStatus
    Okay = 0
    ''' <summary>The licence server did not grant the licence.</summary>
    Refused = 1
End Enum

''' <summary>
''' The licence state of a product.
''' </summary>
Public Enum SolvofenLicenseStatus
    Okay = 0
    NotLicensed = 1
End Enum

''' <summary>
''' Texts for the licence results.
''' </summary>
Public NotInheritable Class SolvofenLicenseInformation

    Private Sub New()
    End Sub

    Public Shared Function CheckOutStatusDescription(status As SolvofenLicenseCheckOutStatus) As String
        Select Case status
            Case SolvofenLicenseCheckOutStatus.Okay
                Return "The licence was checked out."
            Case SolvofenLicenseCheckOutStatus.Refused
                Return "The licence server refused the checkout: the product is not licensed on this machine."
        End Select
        Return "Unknown checkout status."
    End Function

End Class

''' <summary>
''' The licensing client of the products. Here it has no server: it is initialized, refuses every
''' checkout and reports every product as not licensed.
''' </summary>
Public Class SolvofenLicensing

    ''' <summary>
    ''' True: the client is ready to ask for licences.
    ''' </summary>
    Public ReadOnly Property IsInitialized As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Asks for the product's licence: always refused.
    ''' </summary>
    Public Function Checkout(productCode As SolvofenProductCode) As SolvofenLicenseCheckOutStatus
        Return SolvofenLicenseCheckOutStatus.Refused
    End Function

    ''' <summary>
    ''' Returns the product's licence: none is ever held, so there is nothing to return.
    ''' </summary>
    Public Sub CheckInByProduct(productCode As SolvofenProductCode)
    End Sub

    ''' <summary>
    ''' The product's licence state: always not licensed.
    ''' </summary>
    Public Function LicenseStatus(productCode As SolvofenProductCode) As SolvofenLicenseStatus
        Return SolvofenLicenseStatus.NotLicensed
    End Function

End Class
