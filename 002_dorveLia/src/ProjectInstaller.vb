' Installs a Windows service named dorveLia and starts it, then writes its database connection
' settings and syslog port under HKLM\SOFTWARE\CalriVel. Install picks the service account from
' installer parameters or from LFConfig.ini in the install folder, and decrypts Rijndael values
' that end in "=". Commit runs after the base commit: it picks a SQL server, derives the database
' password from an MD5 hash of the server name, and stores two RC4-and-Base64 encoded connection
' strings. Install and Commit each set strPath before anything else, because GetConfigFile reads
' from it.
Imports System.Security.Cryptography
Imports System.IO
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.Environment
Imports System.Data.SqlClient
Imports System.Net

#Region " LF Install "

<RunInstaller(True)> _
Public Class ProjectInstaller
    Inherits System.Configuration.Install.Installer

    ''' <summary>
    ''' Install folder with a trailing backslash, rebuilt by Install and Commit from the InstPath
    ''' parameter; GetConfigFile builds the LFConfig.ini path from it.
    ''' </summary>
    Dim strPath As String

#Region " Component Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Installer overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ServiceProcessInstaller1 As System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents ServiceInstaller1 As System.ServiceProcess.ServiceInstaller

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ServiceProcessInstaller1 = New System.ServiceProcess.ServiceProcessInstaller
        Me.ServiceInstaller1 = New System.ServiceProcess.ServiceInstaller
        '
        'ServiceProcessInstaller1
        '
        Me.ServiceProcessInstaller1.Account = System.ServiceProcess.ServiceAccount.LocalSystem
        Me.ServiceProcessInstaller1.Password = Nothing
        Me.ServiceProcessInstaller1.Username = Nothing
        '
        'ServiceInstaller1
        '
        Me.ServiceInstaller1.ServiceName = "dorveLia"
        Me.ServiceInstaller1.StartType = System.ServiceProcess.ServiceStartMode.Automatic
        '
        'ProjectInstaller
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.ServiceProcessInstaller1, Me.ServiceInstaller1})

    End Sub
#End Region

    Public Overrides Sub Install(ByVal savedState As System.Collections.IDictionary)
        ' The last backslash-separated segment is removed with Replace, so "C:\App\svc.exe"
        ' becomes "C:\App\"; Replace removes every occurrence of that segment text, not just the
        ' trailing one.
        strPath = Context.Parameters("InstPath")
        Dim StrArray As Object = Split(strPath, "\")
        If Left(strPath, 1) = "\" Then
            strPath = "\" & Replace(strPath, StrArray(UBound(StrArray)), "")
        Else
            strPath = Replace(strPath, StrArray(UBound(StrArray)), "")
        End If
        StrArray = Nothing
        Dim strPass As String
        Dim strUser As String = Context.Parameters("SERVICEUSERNAME") : strPass = Context.Parameters("SERVICEPASSWORD")
        ' LFConfig.ini is only read when no user name was passed and EDITA1 is empty.
        If strUser = "" And Context.Parameters("EDITA1") = "" Then
            strUser = GetConfigFile("Username") : strPass = GetConfigFile("Password")
        End If
        ' Clearing both values keeps the LocalSystem account set in InitializeComponent; a user
        ' name without a password also falls back to it.
        If strUser = "" Or strPass = "" Then
            ServiceProcessInstaller1.Username = Nothing : ServiceProcessInstaller1.Password = Nothing
        Else
            ' A trailing "=" is taken as Base64 padding from DecryptString128Bit's format. The
            ' empty key is padded by that function to its fixed 32-character length.
            If Right(strUser, 1) = "=" Then 'Looks like it's encrypted by LF
                ServiceProcessInstaller1.Username = DecryptString128Bit(strUser, "") 'Decrypt with no LF Key
            Else
                ServiceProcessInstaller1.Username = strUser 'Must be a plain value without "=" at the end
            End If
            If Right(strPass, 1) = "=" Then
                ServiceProcessInstaller1.Password = DecryptString128Bit(strPass, "") 'Decrypt with no LF Key
            Else
                ServiceProcessInstaller1.Password = strPass
            End If
        End If
        ' The base installer registers the service with whatever account was set above, so the
        ' account must be resolved before this call.
        MyBase.Install(savedState)
    End Sub

    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        ' The base commit runs first, so the service is already registered before its settings are
        ' written and it is started.
        MyBase.Commit(savedState)

        strPath = Context.Parameters("InstPath")
        Dim lfService As ServiceController
        Dim StrArray As Object = Split(strPath, "\")
        Dim strArchiveDB, strDB, strPass, strSQLServer, strUser As String
        If Left(strPath, 1) = "\" Then
            strPath = "\" & Replace(strPath, StrArray(UBound(StrArray)), "")
        Else
            strPath = Replace(strPath, StrArray(UBound(StrArray)), "")
        End If
        StrArray = Nothing

        'Find out which SQL server to use
        strSQLServer = Context.Parameters("EDITA1")
        ' Source order is EDITA1, then SQLSERVER, then LFConfig.ini, then an interactive prompt.
        If strSQLServer = "" Then
            strSQLServer = Context.Parameters("SQLSERVER")
        End If
        If strSQLServer = "" Then
            strSQLServer = GetConfigFile("SQLServer")
        End If
        ' The prompt repeats until the answer contains a dot, so a single-label host name or a
        ' cancelled box (which returns "") asks again.
        Do While strSQLServer = ""
            strSQLServer = InputBox("Please provide the Fully Qualified Domain Name (FQDN) of the MS SQL server.  It cannot be blank.", "SQL Server Addres", "")
            If InStr(strSQLServer, ".") = 0 Then
                strSQLServer = ""
            End If
        Loop

        strDB = "lfEvents"
        strArchiveDB = "lfEventsArchive"
        strUser = "lfsa"
        ' Spaces are removed and case is folded before hashing, so " DB01.Corp.Local" and
        ' "db01.corp.local" give the same password. Any machine pointed at that server derives the
        ' same value.
        strPass = GenerateHash(LCase(Replace(strSQLServer, " ", "")))
        ' Slot 1 holds the main database settings in Token1 to Token5. Each part of the connection
        ' string is RC4-encrypted under its own key.
        StoreDSN(RC4Enc("DRIVER={SQL Server}", "<driver-key-1>"), RC4Enc("SERVER=" & strSQLServer, "<server-key-1>"), RC4Enc("UID=" & strUser, "<uid-key-1>"), RC4Enc("PWD=" & strPass, "<pwd-key-1>"), RC4Enc("DATABASE=" & strDB, "<database-key-1>"), 1)
        ' Slot 2 holds the archive database settings in Token6 to Token9 and Token0.
        StoreDSN(RC4Enc("DRIVER={SQL Server}", "<driver-key-2>"), RC4Enc("SERVER=" & strSQLServer, "<server-key-2>"), RC4Enc("UID=" & strUser, "<uid-key-2>"), RC4Enc("PWD=" & strPass, "<pwd-key-2>"), RC4Enc("DATABASE=" & strArchiveDB, "<database-key-2>"), 2)
        ' A missing or non-numeric EDITA2 gives port 514 in StorePort.
        StorePort(Context.Parameters("EDITA2"))

        'Start the service
        lfService = New ServiceController("dorveLia")
        ' Start throws if the service cannot start, which fails the commit; Close only releases
        ' the controller handle.
        lfService.Start()
        lfService.Close()

    End Sub


#Region " Register LF "
    ''' <summary>
    ''' Result codes: 8 when the procedure returns no row, 5 when the connection fails, otherwise
    ''' the first column of lfRegister's first row.
    ''' </summary>
    Private Function RegisterLicense(ByVal strLicense As String) As Integer
        Dim mydb As Object
        Dim connectionstring As String
        Dim intResult As Integer = 8
        mydb = CreateObject("ADODB.Connection")
        connectionstring = "DRIVER={SQL Server};SERVER=dbservices.example;UID=<username>;PWD=<password>;DATABASE=DB_296612_lfdb"
        Dim myrecordset As Object
        Try
            mydb.Open(connectionstring)
        Catch err As Exception
            intResult = 5
        End Try
        If intResult <> 5 Then
            myrecordset = CreateObject("ADODB.Recordset")
            ' Single quotes in the license are doubled so the value stays inside its SQL literal.
            ' The machine's directory GUID is found by its computer account name, which is the
            ' machine name plus "$".
            myrecordset.Open("EXEC lfRegister '" & Replace(strLicense, "'", "''") & "','" & GetGUID(Environment.MachineName & "$") & "','" & Environment.MachineName & "'", mydb)
            If Not myrecordset.BOF And Not myrecordset.EOF Then
                intResult = myrecordset.Fields(0).Value
            End If
            myrecordset.Close()
            mydb.Close()
            myrecordset = Nothing
        End If
        mydb = Nothing
        Return intResult
    End Function

    Private Function GetGUID(ByVal strServer As String) As String
        Dim strGuid As String
        ' GetDN supplies the distinguished name. The bound object's guid property is hex text,
        ' which GuidToString reformats.
        Dim objComputer As Object = GetObject("LDAP://" & GetDN(strServer))
        If Err.Number = 0 Then
            strGuid = GuidToString(objComputer.guid)
        Else
            strGuid = ""
        End If
        objComputer = Nothing
        Return strGuid
    End Function

    ''' <summary>
    ''' Reverses the byte order of the first three groups to give the usual GUID layout. For
    ''' example, "00112233445566778899AABBCCDDEEFF" becomes "33221100-5544-7766-8899-AABBCCDDEEFF".
    ''' </summary>
    Private Function GuidToString(ByVal strGuid As String) As String
        Return Mid(strGuid, 7, 2) & Mid(strGuid, 5, 2) & Mid(strGuid, 3, 2) & Left(strGuid, 2) & "-" & _
            Mid(strGuid, 11, 2) & Mid(strGuid, 9, 2) & "-" & _
            Mid(strGuid, 15, 2) & Mid(strGuid, 13, 2) & "-" & _
            Mid(strGuid, 17, 4) & "-" & _
            Mid(strGuid, 21, 12)
    End Function

    Private Function GetDN(ByVal strsAMAccountName As String) As String
        Dim objCmd, objconnect As Object
        Dim strDN As String
        Dim rs As Object
        Dim strHost As Object = UCase(System.Net.Dns.GetHostByName("LocalHost").HostName)
        Dim strsQL As Object
        ' With host "PC1.CORP.LOCAL" the text after the first dot becomes "DC=CORP,DC=LOCAL",
        ' giving "PC1.CORP.LOCAL/DC=CORP,DC=LOCAL"; this names the host as the LDAP server and the
        ' domain as the search base.
        Dim strDomain As Object = strHost & "/DC=" & Replace(Right(strHost, Len(strHost) - InStr(strHost, ".")), ".", ",DC=")
        objCmd = CreateObject("ADODB.Command")
        objconnect = CreateObject("ADODB.Connection")
        objconnect.Provider = "ADsDSOObject"
        objconnect.Open("ADs Provider")
        ' ADSI query format of base, filter, returned attribute and scope; subtree searches the
        ' whole domain.
        strsQL = "<LDAP://" & strDomain & ">;(sAMAccountName=" & strsAMAccountName & ");distinguishedName;subtree"

        objCmd.ActiveConnection = objconnect
        objCmd.CommandText = strsQL

        rs = objCmd.Execute
        ' With no match the function returns "", so the LDAP bind in GetGUID gets an empty path.
        If Not rs.BOF And Not rs.EOF Then
            strDN = rs.Fields(0).Value
        Else
            strDN = ""
        End If
        rs.Close()
        rs = Nothing
        objconnect.Close()
        objconnect = Nothing
        objCmd = Nothing
        Return strDN
    End Function

    Public Function DecryptString128Bit(ByVal vstrStringToBeDecrypted As String, ByVal vstrDecryptionKey As String) As String
        Dim bytDataToBeDecrypted() As Byte
        Dim RijndaelCipher As RijndaelManaged = New RijndaelManaged()
        Dim bytTemp() As Byte
        Dim bytDecryptionKey() As Byte
        Dim bytIV() As Byte = {167, 30, 5, 127, 82, 41, 122, 8, 186, 110, 78, 3, 1, 181, 58, 67}
        Dim intLength As Integer
        Dim intRemaining As Integer
        Dim memoryStream As MemoryStream
        Dim cryptoStream As CryptoStream


        'Set a working default value for the decrypted string...
        DecryptString128Bit = String.Empty

        'First convert the Base64 string back to a byte array...
        bytDataToBeDecrypted = Convert.FromBase64String(vstrStringToBeDecrypted)

        'Make sure the passphrase is the correct length...
        intLength = Len(vstrDecryptionKey)
        ' The key is forced to exactly 32 characters, either truncated or padded with "L". Those
        ' 32 ASCII bytes make a 256-bit Rijndael key used with the fixed IV below.
        If intLength >= 32 Then
            vstrDecryptionKey = Left(vstrDecryptionKey, 32)
        Else
            intLength = Len(vstrDecryptionKey)
            intRemaining = 32 - intLength
            vstrDecryptionKey = vstrDecryptionKey & StrDup(intRemaining, "L")
        End If

        'Convert the passphrase to its byte array representation...
        bytDecryptionKey = System.Text.Encoding.ASCII.GetBytes(vstrDecryptionKey.ToCharArray())

        'Create uninitialized mem stream and cryptostream...
        bytTemp = New Byte((bytDataToBeDecrypted.Length) + 1 - 1) {}
        memoryStream = New MemoryStream(bytDataToBeDecrypted)
        ' Any decryption or stream error is swallowed, and the result is built from whatever
        ' reached bytTemp, possibly only nulls.
        Try
            cryptoStream = New CryptoStream(memoryStream, RijndaelCipher.CreateDecryptor(bytDecryptionKey, bytIV), CryptoStreamMode.Read)

            'Decrypt the data and store in temp byte array...
            cryptoStream.Read(bytTemp, 0, bytTemp.Length)

            cryptoStream.FlushFinalBlock()

            'Close both streams...
            memoryStream.Close()
            cryptoStream.Close()
        Catch
        End Try

        'Convert byte array to string and return value...
        DecryptString128Bit = StripNullCharacters(System.Text.Encoding.ASCII.GetString(bytTemp))

    End Function

    Public Function StripNullCharacters(ByVal vstrStringWithNulls As String) As String

        'Strips any null characters from the string...
        Dim intPosition As Integer
        Dim strStringWithoutNulls As String

        intPosition = 1
        strStringWithoutNulls = vstrStringWithNulls

        Do While intPosition > 0
            intPosition = InStr(intPosition, vstrStringWithNulls, vbNullChar)

            If intPosition > 0 Then
                strStringWithoutNulls = Left$(strStringWithoutNulls, intPosition - 1) & Right(strStringWithoutNulls, (Len(strStringWithoutNulls) - intPosition))
            End If

            ' A null stays at the same input position while the copy shrinks, so the search keeps
            ' hitting it. For example, "ab" plus two nulls is cut at position 3 twice, to "ab"
            ' plus one null and then "ab"; the loop then exits because 3 exceeds length 2.
            If intPosition > strStringWithoutNulls.Length Then
                Exit Do
            End If
        Loop

        Return strStringWithoutNulls

    End Function


#End Region

#Region " Parse Console Information "

    Private Function StoreDSN(ByVal strValue1 As String, ByVal strValue2 As String, ByVal strValue3 As String, ByVal strValue4 As String, ByVal strValue5 As String, ByVal intValue6 As Int16)
        Dim regkey As RegistryKey
        ' Opened writable, and created under SOFTWARE if it is missing; both steps need write
        ' access to HKLM.
        regkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\CalriVel", True)
        If regkey Is Nothing Then
            regkey = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
            regkey.CreateSubKey("CalriVel")
            regkey.Close()
            regkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\CalriVel", True)
        End If
        ' The last argument picks the slot: 1 for Token1 to Token5, 2 for Token6 to Token9 and
        ' Token0. Any other value writes nothing.
        If intValue6 = 1 Then
            regkey.SetValue("Token1", strValue1)
            regkey.SetValue("Token2", strValue2)
            regkey.SetValue("Token3", strValue3)
            regkey.SetValue("Token4", strValue4)
            regkey.SetValue("Token5", strValue5)
        ElseIf intValue6 = 2 Then
            regkey.SetValue("Token6", strValue1)
            regkey.SetValue("Token7", strValue2)
            regkey.SetValue("Token8", strValue3)
            regkey.SetValue("Token9", strValue4)
            regkey.SetValue("Token0", strValue5)
        End If
        regkey.Close()
        regkey = Nothing
    End Function

    Private Function StorePort(ByVal strPort As String)
        Dim intPort As Integer
        If Not IsNumeric(strPort) Then
            intPort = 514
        Else
            ' An Integer passed to SetValue is stored as a DWORD registry value.
            intPort = CType(strPort, Integer)
        End If
        Dim regkey As RegistryKey
        regkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\CalriVel", True)
        If regkey Is Nothing Then
            regkey = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
            regkey.CreateSubKey("CalriVel")
            regkey.Close()
            regkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\CalriVel", True)
        End If
        regkey.SetValue("SyslogPort", intPort)
        regkey.Close()
        regkey = Nothing
    End Function

    ''' <summary>
    ''' Writes the text as a row in the Debug table of the remote database, with quotes doubled.
    ''' Connection errors are not caught, so they reach the caller.
    ''' </summary>
    Private Function Debug(ByVal strString As String)
        Dim mydb, myrecordset As Object
        mydb = CreateObject("ADODB.Connection")
        Dim connectionstring As String = _
              "DRIVER={SQL Server};SERVER=dbservices.example;UID=<username>;PWD=<password>;DATABASE=DB_296612_lfdb"
        mydb.Open(connectionstring)
        myrecordset = CreateObject("ADODB.Recordset")
        myrecordset.Open("INSERT INTO Debug (string) values('" & Replace(strString, "'", "''") & "')", mydb)
        mydb.Close()
        myrecordset = Nothing : mydb = Nothing
    End Function
#End Region


#Region " Encryption Functions "

    Private Function EnDeCrypt(ByVal plaintxt As Object, ByVal psw As Object) As Object
        Dim intPos, intIndex, intSeed, strCipher, intCipherByte As Object
        Dim intI As Object = 0
        Dim intLength As Object
        Dim intJ As Object = 0
        Dim intKeyByte As Object
        Dim arrKey() As Object
        Dim arrBox(255) As Object
        arrKey = New Object(255) {}
        intLength = Len(psw)
        Dim objTemp, objSwap As Object
        ' Key scheduling: the key characters repeat cyclically to fill 256 entries, and the box is
        ' scrambled by 256 swaps.
        For intIndex = 0 To 255
            arrKey(intIndex) = Asc(Mid(psw, (intIndex Mod intLength) + 1, 1))
            arrBox(intIndex) = intIndex
        Next
        intSeed = 0
        For intIndex = 0 To 255
            intSeed = (intSeed + arrBox(intIndex) + arrKey(intIndex)) Mod 256
            objSwap = arrBox(intIndex)
            arrBox(intIndex) = arrBox(intSeed)
            arrBox(intSeed) = objSwap
        Next
        ' Each character is XORed with the next keystream byte, so running the output through
        ' again with the same key gives the input back.
        For intPos = 1 To Len(plaintxt)
            intI = (intI + 1) Mod 256
            intJ = (intJ + arrBox(intI)) Mod 256
            objTemp = arrBox(intI)
            arrBox(intI) = arrBox(intJ)
            arrBox(intJ) = objTemp
            intKeyByte = arrBox((arrBox(intI) + arrBox(intJ)) Mod 256)
            intCipherByte = Asc(Mid(plaintxt, intPos, 1)) Xor intKeyByte
            strCipher = strCipher & Chr(intCipherByte)
        Next
        EnDeCrypt = strCipher
    End Function

    Private Function RC4Enc(ByVal strText As String, ByVal strKey As String) As String
        ' Base64 turns the RC4 output, which can hold any character code, into printable text for
        ' the registry.
        Return Replace(base64_encode(EnDeCrypt(strText, strKey)), "'", "''")
    End Function

    Private Function base64_encode(ByVal strIn As String) As String
        Dim strChar1, strChar2, strChar3 As String
        Dim intPos As Integer
        Dim strOut As String
        Dim intW1, intW2, intW3, intW4 As Integer
        ' Three input characters become four 6-bit indexes. Missing trailing characters give -1,
        ' which mimeencode renders as nothing, so no "=" padding is written: "A" (65) gives
        ' indexes 16 and 16, which is "QQ" rather than "QQ==".
        For intPos = 1 To Len(strIn) Step 3
            strChar1 = Asc(Mid(strIn, intPos, 1))
            ' Appending a null gives Asc a character even past the end of the input, so a missing
            ' character counts as 0.
            strChar2 = Asc(Mid(strIn, intPos + 1, 1) & vbNullChar)
            strChar3 = Asc(Mid(strIn, intPos + 2, 1) & vbNullChar)
            intW1 = Int(strChar1 / 4)
            intW2 = (strChar1 And 3) * 16 + Int(strChar2 / 16)
            If Len(strIn) >= intPos + 1 Then
                intW3 = (strChar2 And 15) * 4 + Int(strChar3 / 64)
            Else
                intW3 = -1
            End If
            If Len(strIn) >= intPos + 2 Then
                intW4 = strChar3 And 63
            Else
                intW4 = -1
            End If
            strOut = strOut & mimeencode(intW1) & mimeencode(intW2) & mimeencode(intW3) & mimeencode(intW4)
        Next
        Return strOut
    End Function

    Private Function mimeencode(ByVal intIn As Integer) As String
        Dim strBase64 As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"
        ' Negative indexes mark positions past the input and produce no character.
        If intIn >= 0 Then
            mimeencode = Mid(strBase64, intIn + 1, 1)
        Else
            mimeencode = ""
        End If
    End Function

    'Purpose   : Returns the MD5 hash of the source text as a Base64 string
    'Inputs    : Source text
    'Outputs   : fixed length string

    Private Function GenerateHash(ByVal SourceText As String) As String
        ' MD5 always yields 16 bytes, so the Base64 text is always 24 characters. Characters
        ' outside ASCII are encoded as "?" before hashing.
        Dim ByteHash() As Byte
        Dim ByteSourceText() As Byte
        Dim Md5 As System.Security.Cryptography.MD5CryptoServiceProvider
        'Create an encoding object to ensure the encoding standard for the source text
        Dim Ue As New System.Text.ASCIIEncoding
        'Retrieve a byte array based on the source text
        ByteSourceText = Ue.GetBytes(SourceText)
        'Instantiate an MD5 object to perform the hash transformation
        Md5 = New System.Security.Cryptography.MD5CryptoServiceProvider
        'Perform the hash transformation and store it in a byte array
        ByteHash = Md5.ComputeHash(ByteSourceText)
        'Now return a Base64 string representation of the byte array
        Return Replace(Convert.ToBase64String(ByteHash), "'", "''")
    End Function

    ''' <summary>
    ''' Returns the text after the first line that starts with the given name and "="
    ''' (case-sensitive). A missing file or no match returns Nothing, which VB treats as equal to
    ''' "", so callers see a blank value.
    ''' </summary>
    Private Function GetConfigFile(ByVal strVar As String) As String
        Try
            Dim strLog As String
            Dim objReader As New StreamReader(strPath & "LFConfig.ini")
            Try
                Do
                    strLog = objReader.ReadLine
                    ' Replace removes every occurrence of "name=" in the line, not only the
                    ' prefix.
                    If Left(strLog, Len(strVar) + 1) = strVar & "=" Then
                        Return Replace(strLog, strVar & "=", "")
                    End If
                Loop Until objReader.Peek = -1
            Catch
            Finally
                objReader.Close()
            End Try
        Catch
        End Try
    End Function


#End Region

End Class


#End Region
