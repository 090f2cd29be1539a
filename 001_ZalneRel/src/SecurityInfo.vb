' Wraps DES encryption behind an unlock-code check and uses it to build and read license strings.
' SecurityInfo turns text into Base64 ciphertext and back, and returns an empty string on a wrong
' unlock code or any failure. SecurityKey holds license fields, packs them as
' Designers|CompanyKey|Viewers|dates|Version.Jobs and encrypts the result in LicenseString.
' Reading goes the other way: SetLicenseKey or the three-argument constructor stores the
' ciphertext, LicenseDecrypt decrypts it again on every access, and LoadFromLicenseKey and
' IsLicenseValid parse the plaintext.
Imports System.IO
Imports System.Security.Cryptography

Public Class SecurityInfo

    ''' <summary>
    ''' Both failure paths return an empty string, so callers cannot tell a wrong unlock code from a
    ''' failed encryption.
    ''' </summary>
    Public Shared Function Encrypt(sUnlock As String, PlainText As String) As String
        Try
            If sUnlock = "<UNLOCK_CODE>" Then
                Dim key As New DESCryptoServiceProvider()
                ' Give the key a value of 8 ASCII characters (64 bits).
                key.Key = System.Text.Encoding.ASCII.GetBytes("<DESKEY>")
                ' DES has an initialization vector (IV) value of 8 ASCII characters (64 bits).
                key.IV = System.Text.Encoding.ASCII.GetBytes("<DES_IV>")
                ' The raw ciphertext bytes are Base64-encoded so the license can be stored and
                ' passed around as text.
                Return Convert.ToBase64String(Encrypt(PlainText, key))
            Else
                Return ""
            End If

        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Shared Function Decrypt(sUnlock As String, PlainText As String) As String
        Try
            If sUnlock = "<UNLOCK_CODE>" Then
                Dim key As New DESCryptoServiceProvider()
                ' Give the key a value of 8 ASCII characters (64 bits).
                key.Key = System.Text.Encoding.ASCII.GetBytes("<DESKEY>")
                ' DES has an initialization vector (IV) value of 8 ASCII characters (64 bits).
                key.IV = System.Text.Encoding.ASCII.GetBytes("<DES_IV>")
                ' Malformed Base64 or ciphertext whose padding does not check out throws here, and
                ' the Catch below turns that into an empty string.
                Dim CypherText() As Byte = Convert.FromBase64String(PlainText)
                Return Decrypt(CypherText, key)
            Else
                Return ""
            End If

        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The text is written as UTF-16 followed by a line break, which the private Decrypt strips
    ''' again with ReadLine.
    ''' </summary>
    Private Shared Function Encrypt(PlainText As String, key As SymmetricAlgorithm) As Byte()
        Dim stream As New MemoryStream()
        ' Create crypto stream.
        Dim encryptStream As New CryptoStream(stream, key.CreateEncryptor(), CryptoStreamMode.Write)
        ' Encrypt.
        Dim writer As New StreamWriter(encryptStream, System.Text.Encoding.Unicode)
        writer.WriteLine(PlainText)
        ' Close everything.
        writer.Close()
        encryptStream.Close()
        ' MemoryStream.ToArray still returns the bytes after the stream has been closed by the
        ' chain above.
        Dim buffer As Byte() = stream.ToArray()
        stream.Close()
        Return buffer
    End Function

    ''' <summary>
    ''' Only the first line of the plaintext is returned, so text that itself contains a line break
    ''' comes back cut at that break.
    ''' </summary>
    Private Shared Function Decrypt(CypherText As [Byte](), key As SymmetricAlgorithm) As String
        Dim stream As New MemoryStream(CypherText)
        ' Create crypto stream
        Dim decryptStream As New CryptoStream(stream, key.CreateDecryptor(), CryptoStreamMode.Read)
        ' Read crypto stream.
        Dim reader As New StreamReader(decryptStream, System.Text.Encoding.Unicode)
        Dim Value As String = reader.ReadLine()
        ' Close everything.
        reader.Close()
        decryptStream.Close()
        stream.Close()
        Return Value
    End Function


End Class

Public Class SecurityKey

    Private sCompany As String
    Private nDesigner As Integer
    Private nViewer As Integer
    Private nVersion As Integer
    Private nJobs As Integer
    Private dPD As Date
    Private dED As Date
    Private dMD As Date

    Private sLicenseStringIn As String = ""
    Private sSecurityKey As String = ""

    Private bLicenseValid As Boolean = False

    ''' <summary>
    ''' Every constructor fills the fields only when the stored security key decrypts to the check
    ''' value; otherwise they stay at their defaults.
    ''' </summary>
    Public Sub New(_sSecurityKey As String)
        sSecurityKey = _sSecurityKey
        If SecurityInfo.Decrypt("", sSecurityKey) = "<LICENSE_CHECK>" Then
            sCompany = ""
            nDesigner = 0
            nViewer = 0
            nVersion = 0
            nJobs = 0
            dPD = Now()
            dED = Now()
            dMD = Now()
        End If
    End Sub

    ''' <summary>
    ''' sLK is the encrypted license string that LicenseDecrypt, LoadFromLicenseKey and
    ''' IsLicenseValid later read.
    ''' </summary>
    Public Sub New(_sCompany As String, sLK As String, _sSecurityKey As String)
        sSecurityKey = _sSecurityKey
        If SecurityInfo.Decrypt("", sSecurityKey) = "<LICENSE_CHECK>" Then
            sCompany = _sCompany
            nDesigner = 0
            nViewer = 0
            nVersion = 0
            nJobs = 0
            dPD = Now()
            dED = Now()
            dMD = Now()
            sLicenseStringIn = sLK
        End If
    End Sub

    ''' <summary>
    ''' The license fields come straight from the arguments, and Jobs defaults to 5 when the caller
    ''' omits it.
    ''' </summary>
    Public Sub New(_sCompany As String, _nDesigner As Integer, _nViewer As Integer, _nVersion As Integer, _dPD As DateTime, _dED As DateTime, _dMD As DateTime, sSecurityKey As String, Optional _nJobs As Integer = 5)
        If SecurityInfo.Decrypt("", sSecurityKey) = "<LICENSE_CHECK>" Then
            sCompany = _sCompany
            nDesigner = _nDesigner
            nViewer = _nViewer
            nVersion = _nVersion
            nJobs = _nJobs
            dPD = _dPD
            dED = _dED
            dMD = _dMD
        End If
    End Sub

    ''' <summary>
    ''' This only reflects the last LoadFromLicenseKey call and stays False until that method has
    ''' run.
    ''' </summary>
    Public ReadOnly Property LicenseValid As Boolean
        Get
            Return bLicenseValid
        End Get
    End Property

    ''' <summary>
    ''' The second bar-separated field of the decrypted license must equal the CompanyKey derived
    ''' from the current company name. There is no handler here, so plaintext without two bars makes
    ''' Substring raise.
    ''' </summary>
    Public Function IsLicenseValid() As Boolean
        Dim Value As String = ""

        Dim i As Integer
        Dim j As Integer

        i = LicenseDecrypt.IndexOf("|") + 1
        j = LicenseDecrypt.IndexOf("|", i)

        Dim k As String = LicenseDecrypt.Substring(i, j - i)

        Return (LicenseDecrypt.Substring(i, j - i) = CompanyKey)
    End Function

    ''' <summary>
    ''' The fields are Designers, company key (skipped here), Viewers, three hex dates and
    ''' Version.Jobs, so "3|A106|10|x.y.z|2.5" gives 3 designers, 10 viewers, version 2 and 5 jobs.
    ''' A failure partway sets the flag to False but keeps the properties already assigned.
    ''' </summary>
    Public Sub LoadFromLicenseKey()
        Try
            Dim pos1 As Integer = LicenseDecrypt.IndexOf("|")
            Dim pos8 As Integer = LicenseDecrypt.IndexOf("|", pos1 + 1)
            Dim pos2 As Integer = LicenseDecrypt.IndexOf("|", pos8 + 1)
            ' The last bar marks the version field, so the date part is the text between the third
            ' bar and the last one.
            Dim pos3 As Integer = LicenseDecrypt.LastIndexOf("|")

            Designers = CInt(LicenseDecrypt.Substring(0, pos1))
            Viewers = CInt(LicenseDecrypt.Substring(pos8 + 1, pos2 - 1 - pos8))

            Dim sLicenseVJ As String = ""
            sLicenseVJ = LicenseDecrypt.Substring(pos3 + 1)
            ' Without a dot the whole tail is the version and Jobs is set to 0.
            If sLicenseVJ.Contains(".") Then
                Dim iPos As Integer
                iPos = sLicenseVJ.IndexOf(".")
                Version = CInt(sLicenseVJ.Substring(0, iPos))
                Jobs = CInt(sLicenseVJ.Substring(iPos + 1))
            Else
                Version = CInt(LicenseDecrypt.Substring(pos3 + 1))
                Jobs = 0
            End If

            Dim sDates As String = LicenseDecrypt.Substring(pos2 + 1, pos3 - (pos2 + 1))
            Dim s1 As String
            Dim s2 As String
            Dim s3 As String

            s1 = sDates.Substring(0, sDates.IndexOf("."))
            ' Each date was stored as the hex form of its yyyyMMdd number, so parsing it from base
            ' 16 gives back those eight decimal digits.
            Dim nPD As Integer = Convert.ToInt64(s1, 16)

            s2 = sDates.Substring(sDates.IndexOf(".") + 1, sDates.LastIndexOf(".") - 1 - sDates.IndexOf("."))
            Dim nED As Integer = Convert.ToInt64(s2, 16)

            s3 = sDates.Substring(sDates.LastIndexOf(".") + 1)
            Dim nMD As Integer = Convert.ToInt64(s3, 16)

            ' The decimal digits are split as four for the year, two for the month and two for the
            ' day; an impossible date throws and clears the flag.
            PD = New Date(CInt(nPD.ToString.Substring(0, 4)), CInt(nPD.ToString.Substring(4, 2)), CInt(nPD.ToString.Substring(6, 2)))
            ED = New Date(CInt(nED.ToString.Substring(0, 4)), CInt(nED.ToString.Substring(4, 2)), CInt(nED.ToString.Substring(6, 2)))
            MD = New Date(CInt(nMD.ToString.Substring(0, 4)), CInt(nMD.ToString.Substring(4, 2)), CInt(nMD.ToString.Substring(6, 2)))

            bLicenseValid = True
        Catch ex As Exception
            bLicenseValid = False
        End Try
    End Sub


    Public ReadOnly Property LicenseDecrypt As String
        Get
            Return SecurityInfo.Decrypt("", sLicenseStringIn)
        End Get
    End Property

    Public Sub SetLicenseKey(sLK As String)
        sLicenseStringIn = sLK
    End Sub

    Public Property Company As String
        Set(value As String)
            sCompany = value
        End Set
        Get
            Return sCompany
        End Get
    End Property

    ''' <summary>
    ''' The key is the first character of the name followed by the hex sum of its character codes,
    ''' so "Abc" gives 65+98+99=262, that is "A106". An empty name gives an empty key.
    ''' </summary>
    Public ReadOnly Property CompanyKey As String
        Get
            If sCompany.Length > 0 Then
                Dim Pos As Integer = 0
                Dim j As Integer = 0
                Dim sValue As String
                For Pos = 0 To sCompany.Length - 1
                    j += Asc(sCompany(Pos))
                Next
                sValue = sCompany(0) & Hex(j)
                Return sValue
            End If
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' Each date is formatted as yyyyMMdd, read as a number and written in hex, and the three
    ''' values are joined with dots in the order PD, ED, MD. LoadFromLicenseKey reverses this.
    ''' </summary>
    Public ReadOnly Property DateKey As String
        Get

            Dim sValue As String

            Dim s1 As String = dPD.ToString("yyyyMMdd")
            Dim Y1 As Integer = Convert.ToInt32(CDec(s1))

            Dim s2 As String = dED.ToString("yyyyMMdd")
            Dim Y2 As Integer = Convert.ToInt32(CDec(s2))

            Dim s3 As String = dMD.ToString("yyyyMMdd")
            Dim Y3 As Integer = Convert.ToInt32(CDec(s3))

            sValue = Hex(Y1) & "." & Hex(Y2) & "." & Hex(Y3)

            Return sValue
        End Get
    End Property

    Public ReadOnly Property LicenseString As String
        Get
            Dim Value As String = ""
            If SecurityInfo.Decrypt("", sSecurityKey) = "<LICENSE_CHECK>" Then

                Dim sLicenseStringOut As String = ""

                ' The field order must match what LoadFromLicenseKey and IsLicenseValid expect:
                ' designers first, company key second, version and jobs last.
                sLicenseStringOut = CStr(Designers) & "|" & CompanyKey & "|" & CStr(Viewers) & "|" & DateKey & "|" & CStr(Version) & "." & CStr(Jobs)
                Value = SecurityInfo.Encrypt("<UNLOCK_CODE>", sLicenseStringOut)
            End If
            Return Value
        End Get
    End Property
    Public Property Designers As Integer
        Set(value As Integer)
            nDesigner = value
        End Set
        Get
            Return nDesigner
        End Get
    End Property
    Public Property Viewers As Integer
        Set(value As Integer)
            nViewer = value
        End Set
        Get
            Return nViewer
        End Get
    End Property
    Public Property Version As Integer
        Set(value As Integer)
            nVersion = value
        End Set
        Get
            Return nVersion
        End Get
    End Property
    Public Property Jobs As Integer
        Set(value As Integer)
            nJobs = value
        End Set
        Get
            Return nJobs
        End Get
    End Property
    Public Property PD As Date
        Set(value As Date)
            dPD = value
        End Set
        Get
            Return dPD
        End Get
    End Property
    Public Property ED As Date
        Set(value As Date)
            dED = value
        End Set
        Get
            Return dED
        End Get
    End Property
    Public Property MD As Date
        Set(value As Date)
            dMD = value
        End Set
        Get
            Return dMD
        End Get
    End Property

End Class
