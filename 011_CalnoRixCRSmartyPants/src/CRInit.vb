' Checks serial numbers and tracks license state in files under the application's base directory.
' CRxj91001001.XALATER splits a dash-separated serial into five parts and stores them in the Input
' fields. Keis then checks them against each other, and the second part picks an edition code. For
' one edition a 31-day trial clock runs off a filler file's creation time. RSIUserInfo keeps a
' user's registration details as a single tab-separated line in a license file, with five of its
' fields passed through the CREncryption Crypto class. The other methods write or read random
' filler files, wrap Crypto, and compare the contents of fixed key files.
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports CREncryption

Public Class CRxj91001001

    ''' <summary>
    ''' XALATER fills Input1 to Input5 from the serial's five segments, and Keis reads them, so they
    ''' must be set before Keis runs.
    ''' </summary>
    Public Input1 As String
    Public Input2 As String
    Public Input3 As String
    Public Input4 As String
    Public Input5 As String
    ''' <summary>
    ''' Only the trial branch of XALATER sets these. DaysLeft holds a number converted to text, and
    ''' it is -1 when the trial has already expired or the marker file could not be written.
    ''' </summary>
    Public DaysLeft As String
    Public ExpiredInfo As String

    ''' <summary>
    ''' Returns True when the fifth segment equals a value derived from the first four. A
    ''' non-numeric or too-short segment, or an overflow, throws, and the Catch turns that into
    ''' False.
    ''' </summary>
    Function Keis() As Boolean

        Try
            Dim Int1 As Integer
            Dim Int2 As Integer
            Dim Int3 As Integer
            Dim Int4 As Integer
            Dim Answer As Integer
            Dim Multiplier As Integer
            Dim Multiplier2 As Integer
            Dim Int2C3 As Integer
            Dim Int3C4 As Integer

            Int1 = CInt(Input1)
            Int2 = CInt(Input2)
            Int3 = CInt(Input3)
            Int4 = CInt(Input4)

            ' The four segments are added as whole numbers before the rounding step below.
            Answer = Int1 + Int2 + Int3 + Int4

            Multiplier = 0

            ' Multiplier counts the steps needed to reach the next multiple of ten, so it is
            ' always 0 to 9. For example, 3431 climbs to 3440, leaving Multiplier at 9.
            While Answer Mod 10 <> 0
                Answer = Answer + 1
                Multiplier = Multiplier + 1
            End While

            ' These take single digits at fixed positions. Segment 1 needs at least 1 character,
            ' segment 2 at least 2, segment 3 at least 4 and segment 4 at least 3; otherwise
            ' Substring throws and the result is False. Int4 is reused here and no longer holds
            ' the whole fourth segment.
            Int2C3 = CInt(Input1.Substring(0, 1))
            Int3C4 = CInt(Input2.Substring(1, 1))
            Int4 = CInt(Input3.Substring(3, 1))
            Multiplier2 = CInt(Input4.Substring(2, 1))

            Dim AdditionationV As Integer

            AdditionationV = Int2C3 + Int3C4 + Int4 + Multiplier2

            ' Continuing the example with segments 1000, 131, 2000 and 300: the digits 1, 3, 0 and
            ' 0 add 4, giving 3444. Adding Multiplier 9 and Multiplier2 0 then gives 3453.
            Answer = Answer + AdditionationV
            Answer = Answer + Multiplier + Multiplier2

            Dim Chops As Integer

            ' Keeps only the last three digits, so 3453 becomes 453. Totals of three digits or
            ' fewer are used as they are.
            If Answer.ToString.Length > 3 Then
                Chops = CInt(Answer.ToString.Substring(Answer.ToString.Length - 3, 3))
            Else
                Chops = Answer
            End If

            ' Puts the Multiplier digit in front as text, so 9 and 453 give 9453. When Multiplier
            ' is 0, CInt drops the leading zero and the expected value is just Chops.
            Chops = CInt(Multiplier.ToString.Trim + Chops.ToString.Trim)

            ' The comparison is numeric, so leading zeros in the fifth segment make no difference.
            If Chops = CInt(Input5) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Returns "INVALID", "T", "EXP", "E", "PRO", "EXAMINEERROR" or "ERROR: " followed by a
    ''' message. As a side effect it sets the Input fields, and on the trial path it also sets
    ''' DaysLeft and ExpiredInfo.
    ''' </summary>
    Function XALATER(ByVal srName As String, ByVal srSerial As String) As String

        Dim Strings() As String
        Dim WorkS As String

        Dim Isk As String
        Dim DateOne As DateTime
        Dim DateTwo As DateTime
        Dim Answer As TimeSpan

        ' Adds a trailing backslash when missing, so file names can be appended directly.
        Dim AppPath As String = System.AppDomain.CurrentDomain.BaseDirectory

        If AppPath.Chars(AppPath.Length - 1) <> "\" Then
            AppPath = AppPath & "\"
        End If

        Try

            WorkS = srSerial
            Strings = WorkS.Split("-"c)

            ' An upper bound of 4 means exactly five segments; a serial with more or fewer dashes
            ' is rejected before any parsing.
            If Strings.GetUpperBound(0) <> 4 Then
                Return "INVALID"
            End If

            ' Keis reads these fields, so they have to be assigned first.
            Input1 = Strings(0)
            Input2 = Strings(1)
            Input3 = Strings(2)
            Input4 = Strings(3)
            Input5 = Strings(4)

            If Keis() = False Then
                Return "INVALID"
            End If

            Dim Cversion As String

            Cversion = Trim(Input2)

            ' Keis has already parsed segment 2 as an integer, so only its numeric value picks the
            ' edition: "0131" selects the same case as "131".
            Select Case CInt(Cversion)

                ' Trial edition, tracked by two files in the base directory.
                Case 131

                    ' CRCtrl.dll marks an expired trial. Once it exists, every later trial check
                    ' returns "EXP" without looking at the clock.
                    If File.Exists(AppPath + "CRCtrl.dll") = True Then
                        DaysLeft = -1
                        ExpiredInfo = "Please visit http://www.softwarestore.example to purchase your copy today!"
                        Return "EXP"
                    End If

                    ' On first use CRSys.dll is created with filler content; its creation time is
                    ' the start of the trial.
                    If File.Exists(AppPath + "CRSys.dll") = False Then
                        Try
                            SpewFile(AppPath + "CRSys.dll")
                        Catch Exp As Exception
                            DaysLeft = -1
                            Return "EXAMINEERROR"
                        End Try
                    End If

                    Try

                        ' The trial ends 31 days after creation. A file created at noon on the 1st
                        ' and checked at noon on the 20th gives 32nd minus 20th, which is 12.0
                        ' days left, with fractions kept.
                        DateOne = File.GetCreationTime(AppPath + "CRSys.dll")
                        Isk = DateOne.ToString

                        DateOne = DateOne.AddDays(31)
                        DateTwo = Now

                        Answer = DateOne.Subtract(DateTwo)

                        ' DaysLeft is a String, so TotalDays is stored through implicit conversion
                        ' as text that includes its fractional part.
                        DaysLeft = Answer.TotalDays

                        If Answer.TotalDays < 0 Then
                            ExpiredInfo = "First use: " + Isk + " / Today: " + DateTwo.ToString + vbCr + vbLf
                            ExpiredInfo = ExpiredInfo + "Please visit http://www.softwarestore.example to purchase your copy today!"
                            ' Writing the marker means later calls stop at the CRCtrl.dll check
                            ' above.
                            SpewFile(AppPath + "CRCtrl.dll")
                            Return "EXP"
                        Else
                            Return "T"
                        End If

                    Catch ExpE As Exception
                        Return "EXAMINEERROR"
                    End Try

                ' The non-trial editions return their code directly and touch no files.
                Case 1725
                    Return "E"

                Case 8878
                    Return "E"

                Case 8978

                    Return "PRO"

                Case 6166
                    Return "PRO"

                Case 2533
                    Return "PRO"

                Case 3755
                    Return "PRO"

                Case 4127
                    Return "PRO"

                Case Else

                    Return "INVALID"

            End Select

        Catch ex As Exception

            ' Adds the inner exception's message in brackets when one exists.
            If Not ex.InnerException Is Nothing Then
                Return "ERROR: " & ex.Message & " - [" & ex.InnerException.Message & "]"
            Else
                Return "ERROR: " & ex.Message
            End If

        End Try

    End Function

    ''' <summary>
    ''' Builds 136,790 random characters and inserts strData at the index given by strData's own
    ''' first four characters read as an integer. strData must therefore start with digits, and that
    ''' index cannot exceed 136,790. Deformprint reads 32 characters back from the same index.
    ''' </summary>
    Sub Informprint(ByVal strFilePath As String, ByVal strData As String)
        Dim sb As StringBuilder
        Dim ra As Random
        Dim strLocation As String
        Dim oneInt As Integer

        sb = New StringBuilder()

        ra = New Random()

        strLocation = strData.Substring(0, 4)

        ' ra.Next(200) yields 0 to 199, and 0 is skipped, so no NUL characters are written. Each
        ' pass through the loop therefore adds at most one character.
        While sb.Length <= 136789
            oneInt = ra.Next(200)
            If oneInt <> 0 Then
                sb.Append(Chr(oneInt))
            End If
        End While

        Dim aData As String

        aData = sb.ToString

        aData = aData.Insert(CType(strLocation, Integer), strData)

        ' A failed delete is ignored; FileMode.Create below truncates an existing file anyway.
        If File.Exists(strFilePath) = True Then
            Try
                File.Delete(strFilePath)
            Catch

            End Try
        End If

        Dim fs As FileStream
        Dim sw As StreamWriter

        fs = New FileStream(strFilePath, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
        ' StreamWriter encodes the text, so the index counts characters rather than bytes.
        ' Deformprint decodes with StreamReader, so its index matches.
        sw = New StreamWriter(fs)
        sw.Write(aData)
        sw.Close()
        fs.Close()
        sw = Nothing
        fs = Nothing

    End Sub

    ''' <summary>
    ''' Returns the 32 characters at strLocation. The file must hold at least strLocation plus 32
    ''' characters. An empty file leaves sData as Nothing, so Substring raises an exception.
    ''' </summary>
    Function Deformprint(ByVal strFilePath As String, ByVal strLocation As String) As String
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim sData As String
        Dim StringLocation As Integer

        StringLocation = CType(strLocation, Integer)

        fs = New FileStream(strFilePath, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
        sr = New StreamReader(fs)

        If sr.Peek >= 1 Then
            sData = sr.ReadToEnd
        End If

        sr.Close()
        fs.Close()
        sr = Nothing
        fs = Nothing

        Deformprint = sData.Substring(StringLocation, 32)

    End Function

    ''' <summary>
    ''' Writes 13,680 random characters to strFilePath. XALATER uses these files as trial markers,
    ''' where only whether they exist and when they were created matter.
    ''' </summary>
    Sub SpewFile(ByVal strFilePath As String)
        Dim sb As New System.Text.StringBuilder
        Dim oneInt As Integer
        Dim ra As New System.Random
        Dim fs As FileStream
        Dim sw As StreamWriter

        While sb.Length <= 13679
            oneInt = ra.Next(200)
            If oneInt <> 0 Then
                sb.Append(Chr(oneInt))
            End If
        End While

        Dim junkData As String = sb.ToString

        If IO.File.Exists(strFilePath) = True Then
            Try
                File.Delete(strFilePath)
            Catch

            End Try
        End If

        ' Errors while opening or writing are swallowed here, so callers get no exception from a
        ' failed write. The Finally block still closes whatever was opened.
        Try
            fs = New FileStream(strFilePath, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
            sw = New StreamWriter(fs)
            sw.Write(junkData)
            sw.Flush()
        Catch

        Finally
            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
            sw = Nothing
            fs = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the file if it is present and ignores failures. XALATER recreates a missing
    ''' CRSys.dll, which moves the trial start to the new creation time.
    ''' </summary>
    Sub ClearSpew(ByVal strFilePath As String)
        If IO.File.Exists(strFilePath) = True Then
            Try
                File.Delete(strFilePath)
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates a new Crypto instance keyed by PassCode on every call.
    ''' </summary>
    Function EncryptIt(ByVal PassCode As String, ByVal ToBeEncrypted As String) As String

        Dim oEncryptor As New CREncryption.CRCryptographyServices.Crypto(PassCode)
        Dim Amg As String
        Amg = oEncryptor.EncryptString(ToBeEncrypted)
        EncryptIt = Amg
        oEncryptor = Nothing

    End Function

    Function DecryptIt(ByVal PassCode As String, ByVal ToBeDecrypted As String) As String

        Dim oEncryptor As New CREncryption.CRCryptographyServices.Crypto(PassCode)
        Dim Amg As String
        Amg = oEncryptor.DecryptString(ToBeDecrypted)
        ' Strips NUL and space padding from both ends of the decrypted text, the same way setline
        ' does.
        DecryptIt = Amg.Trim(Chr(0), Chr(32))

        oEncryptor = Nothing
    End Function

    ''' <summary>
    ''' True only when the key file exists and its whole trimmed contents equal the fixed string.
    ''' cResult is a String, so False is stored as "False" and CBool turns it back into a Boolean.
    ''' </summary>
    Function DecryptEDI() As Boolean

        Dim cResult As String = False
        Dim cWorkString As String

        Dim AppPath As String = System.AppDomain.CurrentDomain.BaseDirectory

        If AppPath.Chars(AppPath.Length - 1) <> "\" Then
            AppPath = AppPath & "\"
        End If

        If File.Exists(AppPath + "Visual.Integration.Studio.Edi.key") = True Then

            Dim fs As FileStream
            Dim sr As StreamReader

            fs = New FileStream(AppPath + "Visual.Integration.Studio.Edi.key", FileMode.Open, FileAccess.Read, FileShare.Read)
            sr = New StreamReader(fs)

            ' An empty file leaves cWorkString as Nothing, so the Trim below raises and the
            ' exception reaches the caller.
            If sr.Peek >= 1 Then
                cWorkString = sr.ReadToEnd
            End If

            sr.Close()
            fs.Close()
            sr = Nothing
            fs = Nothing

            cWorkString = cWorkString.Trim()

            If cWorkString = "<CRP>KEY:VIS238502.234902.34020.304202.2340023.3420300</CRP>" Then
                cResult = True
            End If

        End If

        Return CBool(cResult)

    End Function

    ''' <summary>
    ''' Works like DecryptEDI but checks a different key file against a different fixed string.
    ''' </summary>
    Function DecryptEDIBuilder() As Boolean

        Dim cResult As String = False
        Dim cWorkString As String

        Dim AppPath As String = System.AppDomain.CurrentDomain.BaseDirectory

        If AppPath.Chars(AppPath.Length - 1) <> "\" Then
            AppPath = AppPath & "\"
        End If

        If File.Exists(AppPath + "Visual.Integration.Studio.Edi.Builder.key") = True Then

            Dim fs As FileStream
            Dim sr As StreamReader

            fs = New FileStream(AppPath + "Visual.Integration.Studio.Edi.Builder.key", FileMode.Open, FileAccess.Read, FileShare.Read)
            sr = New StreamReader(fs)

            If sr.Peek >= 1 Then
                cWorkString = sr.ReadToEnd
            End If

            sr.Close()
            fs.Close()
            sr = Nothing
            fs = Nothing

            cWorkString = cWorkString.Trim()

            If cWorkString = "<CRP>KEY:VIS1616.151651.891816.189161.61818.315168.35198.1886</CRP>" Then
                cResult = True
            End If

        End If

        Return CBool(cResult)

    End Function

End Class

''' <summary>
''' Holds one registration record and stores it as a 20-field line in the license file. Validate
''' reports whether the Activated field says True.
''' </summary>
Public Class RSIUserInfo

    Public Company As String
    Public FirstName As String
    Public LastName As String
    Public Address1 As String
    Public Address2 As String
    Public City As String
    Public State As String
    Public Zip As String
    Public ProvinceRegion As String
    Public PostalCodeOther As String
    Public Country As String
    Public Email As String
    Public MACInfo As String
    Public PickedMAC As String
    Public Newsletter As String
    Public SerialNumber As String
    ''' <summary>
    ''' getline joins the fields with Separator, and setline splits on its first character. getline
    ''' only replaces tabs inside values, so a different separator that appears in a value would
    ''' shift every later field.
    ''' </summary>
    Public Separator As String = vbTab
    Public InstallDate As String
    Public ActivatedDate As String
    Public KillDate As String
    Public Activated As String

    ''' <summary>
    ''' SetKeys passes this to Crypto in both getline and setline; a line only round-trips when both
    ''' use the same value.
    ''' </summary>
    Private m_PassPhrase As String = "Unable to locate crsys.dll"
    Private m_ProductCode As String = "VISRSI3000"
    ''' <summary>
    ''' The file name is joined to the application's base directory in WriteFile and ReadFile.
    ''' </summary>
    Private m_LicenseFile As String = "VIS.LIC"
    Private m_PassCode As String
    Private m_KeyCode As String

    Public Sub New()
        ResetUser()
    End Sub

    ''' <summary>
    ''' Dates use month/day/year without zero padding, so March 7 gives "3/7/" followed by the year.
    ''' KillDate is 15 days after today. Activated starts as "False", so Validate reports False for
    ''' a new record.
    ''' </summary>
    Private Sub ResetUser()
        Company = ""
        FirstName = ""
        LastName = ""
        Address1 = ""
        Address2 = ""
        City = ""
        State = ""
        Zip = ""
        ProvinceRegion = ""
        PostalCodeOther = ""
        Country = ""
        Email = ""
        MACInfo = ""
        PickedMAC = ""
        Newsletter = "True"
        SerialNumber = ""
        InstallDate = Now.Month.ToString.Trim() & "/" & Now.Day.ToString.Trim() & "/" & Now.Year.ToString.Trim()
        KillDate = Now.AddDays(15).Month.ToString.Trim() & "/" & Now.AddDays(15).Day.ToString.Trim() & "/" & Now.AddDays(15).Year.ToString.Trim()
        ActivatedDate = ""
        Activated = "False"
    End Sub

    ''' <summary>
    ''' Only stores the two values; callers ignore its return value.
    ''' </summary>
    Private Function SetKeys(ByVal passCode As String, ByVal keyCode As String) As String
        m_PassCode = passCode
        m_KeyCode = keyCode
    End Function

    Public Function geteline() As String
        Dim temp As String = getline()
        Return temp
    End Function

    Public Function seteline(ByVal line As String)
        setline(line)
    End Function

    ''' <summary>
    ''' Returns the 20-field line that WriteFile saves. It also changes this object, because Nothing
    ''' values are replaced with defaults and tabs with spaces.
    ''' </summary>
    Public Function getline() As String

        SetKeys(m_PassPhrase, m_ProductCode)

        Dim oEncryptor As New CREncryption.CRCryptographyServices.Crypto(m_PassCode)

        ' Null fields get the same defaults that ResetUser gives, so the concatenation below never
        ' sees Nothing.
        If Company Is Nothing Then
            Company = ""
        End If
        If FirstName Is Nothing Then
            FirstName = ""
        End If
        If LastName Is Nothing Then
            LastName = ""
        End If
        If Address1 Is Nothing Then
            Address1 = ""
        End If
        If Address2 Is Nothing Then
            Address2 = ""
        End If
        If City Is Nothing Then
            City = ""
        End If
        If State Is Nothing Then
            State = ""
        End If
        If Zip Is Nothing Then
            Zip = ""
        End If
        If ProvinceRegion Is Nothing Then
            ProvinceRegion = ""
        End If
        If PostalCodeOther Is Nothing Then
            PostalCodeOther = ""
        End If
        If Country Is Nothing Then
            Country = ""
        End If
        If Email Is Nothing Then
            Email = ""
        End If
        If MACInfo Is Nothing Then
            MACInfo = ""
        End If
        If PickedMAC Is Nothing Then
            PickedMAC = ""
        End If
        If Newsletter Is Nothing Then
            Newsletter = "True"
        End If
        If SerialNumber Is Nothing Then
            SerialNumber = ""
        End If

        Dim WillBe As String
        Dim Kill As String
        Dim Serial As String
        Dim MAC As String
        Dim Fool As String

        If InstallDate Is Nothing Then
            InstallDate = Now.Month.ToString.Trim() & "/" & Now.Day.ToString.Trim() & "/" & Now.Year.ToString.Trim()
        End If
        If KillDate Is Nothing Then
            KillDate = Now.AddDays(15).Month.ToString.Trim() & "/" & Now.AddDays(15).Day.ToString.Trim() & "/" & Now.AddDays(15).Year.ToString.Trim()
        End If
        If ActivatedDate Is Nothing Then
            ActivatedDate = ""
        End If
        If Activated Is Nothing Then
            Activated = "False"
        End If

        ' Removing tabs keeps each value in one field, so the line has 19 separators and splits
        ' back into exactly 20 parts.
        Company = Company.Replace(vbTab, " ")
        FirstName = FirstName.Replace(vbTab, " ")
        LastName = LastName.Replace(vbTab, " ")
        Address1 = Address1.Replace(vbTab, " ")
        Address2 = Address2.Replace(vbTab, " ")
        City = City.Replace(vbTab, " ")
        State = State.Replace(vbTab, " ")
        Zip = Zip.Replace(vbTab, " ")
        ProvinceRegion = ProvinceRegion.Replace(vbTab, " ")
        PostalCodeOther = PostalCodeOther.Replace(vbTab, " ")
        Country = Country.Replace(vbTab, " ")
        Email = Email.Replace(vbTab, " ")
        MACInfo = MACInfo.Replace(vbTab, " ")
        PickedMAC = PickedMAC.Replace(vbTab, " ")
        Newsletter = Newsletter.Replace(vbTab, " ")
        SerialNumber = SerialNumber.Replace(vbTab, " ")
        InstallDate = InstallDate.Replace(vbTab, " ")
        KillDate = KillDate.Replace(vbTab, " ")
        ActivatedDate = ActivatedDate.Replace(vbTab, " ")
        Activated = Activated.Replace(vbTab, " ")

        ' MACInfo, PickedMAC, SerialNumber, KillDate and Activated are stored encrypted; all other
        ' fields are stored as plain text.
        Fool = oEncryptor.EncryptString(PickedMAC)
        Serial = oEncryptor.EncryptString(SerialNumber)

        MAC = oEncryptor.EncryptString(MACInfo)
        Kill = oEncryptor.EncryptString(KillDate)
        WillBe = oEncryptor.EncryptString(Activated)

        ' The field order here must match the index constants in setline; MAC comes at position 12
        ' and Fool at position 13.
        Return Company & Separator & FirstName & Separator & LastName & Separator & Address1 & Separator & Address2 & Separator & City & Separator & State & Separator & Zip & Separator & ProvinceRegion & Separator & PostalCodeOther & Separator & Country & Separator & Email & Separator & MAC & Separator & Fool & Separator & Newsletter & Separator & Serial & Separator & InstallDate & Separator & Kill & Separator & ActivatedDate & Separator & WillBe
    End Function

    ''' <summary>
    ''' Loads a line produced by getline. It returns False and leaves every field unchanged unless
    ''' the line splits into exactly 20 parts.
    ''' </summary>
    Public Function setline(ByVal line As String) As Boolean

        Dim Compab As CREncryption.CRCryptographyServices.Crypto

        Const InstallDateIndex As Integer = 16
        Const KillDateIndex As Integer = 17
        Const ActivatedDateIndex As Integer = 18
        Const ActivatedIndex As Integer = 19
        Const CompanyIndex As Integer = 0
        Const FirstNameIndex As Integer = 1
        Const LastNameIndex As Integer = 2
        Const Address1Index As Integer = 3
        Const Address2Index As Integer = 4
        Const CityIndex As Integer = 5
        Const StateIndex As Integer = 6
        Const ZipIndex As Integer = 7
        Const ProvinceRegionIndex As Integer = 8
        Const PostalCodeOtherIndex As Integer = 9
        Const CountryIndex As Integer = 10
        Const EmailIndex As Integer = 11
        Const MACInfoIndex As Integer = 12
        Const PickedMACIndex As Integer = 13
        Const NewsletterIndex As Integer = 14
        Const SerialNumberIndex As Integer = 15

        Dim Key As String
        Dim Kill As String
        Dim Fool As String
        Dim Serial As String
        Dim MAC As String

        Dim Chops() As String
        Dim ReturnCode As Boolean = True

        SetKeys(m_PassPhrase, m_ProductCode)

        Compab = New CREncryption.CRCryptographyServices.Crypto(m_PassCode)

        ' CChar uses only the first character of Separator.
        Chops = line.Split(CChar(Separator))

        If Chops.GetUpperBound(0) = 19 Then
            Company = Chops(CompanyIndex)
            FirstName = Chops(FirstNameIndex)
            LastName = Chops(LastNameIndex)
            Address1 = Chops(Address1Index)
            Address2 = Chops(Address2Index)
            City = Chops(CityIndex)
            State = Chops(StateIndex)
            Zip = Chops(ZipIndex)
            ProvinceRegion = Chops(ProvinceRegionIndex)
            PostalCodeOther = Chops(PostalCodeOtherIndex)
            Country = Chops(CountryIndex)
            Email = Chops(EmailIndex)

            ' Decrypted values lose NUL and space padding, then any remaining whitespace is
            ' trimmed from both ends.
            MAC = Compab.DecryptString(Chops(MACInfoIndex))
            MACInfo = MAC.Trim(Chr(0), Chr(32))
            MACInfo = MACInfo.Trim

            Fool = Compab.DecryptString(Chops(PickedMACIndex))
            PickedMAC = Fool.Trim(Chr(0), Chr(32))
            PickedMAC = PickedMAC.Trim

            Newsletter = Chops(NewsletterIndex)

            Serial = Compab.DecryptString(Chops(SerialNumberIndex))
            SerialNumber = Serial.Trim(Chr(0), Chr(32))
            SerialNumber = SerialNumber.Trim

            InstallDate = Chops(InstallDateIndex)
            Kill = Compab.DecryptString(Chops(KillDateIndex))
            KillDate = Kill.Trim(Chr(0), Chr(32))
            KillDate = KillDate.Trim
            ActivatedDate = Chops(ActivatedDateIndex)
            Key = Compab.DecryptString(Chops(ActivatedIndex))
            Activated = Key.Trim(Chr(0), Chr(32))
            Activated = Activated.Trim
        Else
            ReturnCode = False
        End If

        Return ReturnCode

    End Function

    ''' <summary>
    ''' Replaces the license file with getline's output, with no trailing newline. Exceptions reach
    ''' the caller after the Finally block has closed the streams.
    ''' </summary>
    Public Function WriteFile()

        Dim FSTREAM As System.IO.FileStream
        Dim STREAMWRITER As System.IO.StreamWriter
        Dim AppPath As String = System.AppDomain.CurrentDomain.BaseDirectory
        Dim PassedLine As String

        If AppPath.Chars(AppPath.Length - 1) <> "\" Then
            AppPath = AppPath & "\"
        End If

        Try
            If IO.File.Exists(AppPath & m_LicenseFile) = True Then
                Try
                    System.IO.File.Delete(AppPath & m_LicenseFile)
                Catch Ex As Exception

                End Try
            End If
            ' FileShare.None stops other handles from opening the file while it is being written.
            FSTREAM = New System.IO.FileStream(AppPath & m_LicenseFile, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
            STREAMWRITER = New System.IO.StreamWriter(FSTREAM)
            PassedLine = geteline()
            STREAMWRITER.Write(PassedLine)
            STREAMWRITER.Flush()
        Catch ex As Exception
            Throw ex
        Finally
            If Not STREAMWRITER Is Nothing Then
                STREAMWRITER.Close()
                STREAMWRITER = Nothing
            End If
            If Not FSTREAM Is Nothing Then
                FSTREAM.Close()
                FSTREAM = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns False when the license file is missing, in which case fields are reset, or when
    ''' opening, reading or parsing throws. An empty file passes Nothing to setline, whose Split
    ''' then throws, so that also gives False.
    ''' </summary>
    Public Function ReadFile() As Boolean

        Dim FSTREAM As System.IO.FileStream
        Dim STREAMREADER As System.IO.StreamReader
        Dim AppPath As String = System.AppDomain.CurrentDomain.BaseDirectory
        Dim PassedLine As String
        Dim ReturnCode As Boolean = True

        If AppPath.Chars(AppPath.Length - 1) <> "\" Then
            AppPath = AppPath & "\"
        End If

        If System.IO.File.Exists(AppPath & m_LicenseFile) = True Then
            Try
                FSTREAM = New System.IO.FileStream(AppPath & m_LicenseFile, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
                STREAMREADER = New System.IO.StreamReader(FSTREAM)
                If STREAMREADER.Peek >= 1 Then
                    PassedLine = STREAMREADER.ReadToEnd
                End If
                ' The result of seteline is discarded, so a line with the wrong field count still
                ' returns True and leaves earlier field values in place.
                seteline(PassedLine)
            Catch ex As Exception
                ReturnCode = False
            Finally
                If Not STREAMREADER Is Nothing Then
                    STREAMREADER.Close()
                    STREAMREADER = Nothing
                End If
                If Not FSTREAM Is Nothing Then
                    FSTREAM.Close()
                    FSTREAM = Nothing
                End If
            End Try
        Else
            ReturnCode = False
            ResetUser()
        End If

        Return ReturnCode

    End Function

    ''' <summary>
    ''' The result of ReadFile is ignored. CBool accepts "True" or "False" in any case, or numeric
    ''' text; anything else raises InvalidCastException. A missing file resets Activated to "False",
    ''' so the result is False.
    ''' </summary>
    Public Function Validate() As Boolean

        ReadFile()
        Return CBool(Activated)

    End Function

    ''' <summary>
    ''' Returns the serial as decrypted by the last setline, or an empty string after ResetUser.
    ''' </summary>
    Public Function GetSerial() As String

        Return SerialNumber

    End Function

End Class
