' Stand-in for CAPICOM, the COM certificate library that is not to be had outside Windows:
' Store, Certificate and the enums the program uses, over X509Store. The CurrentUser "My" store
' is read; under Mono, certmgr puts certificates there.
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

Namespace Global.CAPICOM

    Public Enum CAPICOM_STORE_LOCATION
        CAPICOM_CURRENT_USER_STORE = 2
    End Enum

    Public Enum CAPICOM_STORE_OPEN_MODE
        CAPICOM_STORE_OPEN_READ_ONLY = 0
    End Enum

    Public Enum CAPICOM_CERT_INFO_TYPE
        CAPICOM_CERT_INFO_SUBJECT_SIMPLE_NAME = 0
        CAPICOM_CERT_INFO_ISSUER_DNS_NAME = 7
    End Enum

    Public Class Store
        Private Certs As New List(Of Certificate)

        ''' <summary>
        ''' Location and OpenMode are ignored here: the CurrentUser store is always opened
        ''' read-only, whereas CAPICOM opens the location and mode it is given.
        ''' </summary>
        Public Sub Open(ByVal Location As CAPICOM_STORE_LOCATION, ByVal StoreName As String, ByVal OpenMode As CAPICOM_STORE_OPEN_MODE)
            Dim x509 As New X509Store(StoreName, StoreLocation.CurrentUser)
            x509.Open(OpenFlags.ReadOnly)
            Certs = New List(Of Certificate)
            For Each cert As X509Certificate2 In x509.Certificates
                Certs.Add(New Certificate(cert))
            Next
            x509.Close()
        End Sub

        Public ReadOnly Property Certificates() As List(Of Certificate)
            Get
                Return Certs
            End Get
        End Property

        Public Sub Close()
            Certs = New List(Of Certificate)
        End Sub
    End Class

    Public Class Certificate
        Private ReadOnly Cert As X509Certificate2

        Public Sub New()
        End Sub

        Friend Sub New(ByVal Cert As X509Certificate2)
            Me.Cert = Cert
        End Sub

        Public Function GetInfo(ByVal InfoType As CAPICOM_CERT_INFO_TYPE) As String
            ' Any other info type gives the issuer's DNS name in this stub; CAPICOM answers each
            ' type with its own field.
            If InfoType = CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_SUBJECT_SIMPLE_NAME Then Return Cert.GetNameInfo(X509NameType.SimpleName, False)
            Return Cert.GetNameInfo(X509NameType.DnsName, True)
        End Function

        Public ReadOnly Property Thumbprint() As String
            Get
                Return Cert.Thumbprint
            End Get
        End Property

        Public ReadOnly Property SerialNumber() As String
            Get
                Return Cert.SerialNumber
            End Get
        End Property

        Public ReadOnly Property ValidFromDate() As Date
            Get
                Return Cert.NotBefore
            End Get
        End Property

        Public ReadOnly Property ValidToDate() As Date
            Get
                Return Cert.NotAfter
            End Get
        End Property

        Public Function PublicKey() As PublicKey
            Return New PublicKey(Cert.PublicKey.Oid)
        End Function
    End Class

    Public Class PublicKey
        Private ReadOnly KeyAlgorithm As Oid

        Friend Sub New(ByVal KeyAlgorithm As Oid)
            Me.KeyAlgorithm = KeyAlgorithm
        End Sub

        Public ReadOnly Property Algorithm() As Oid
            Get
                Return KeyAlgorithm
            End Get
        End Property
    End Class

End Namespace
