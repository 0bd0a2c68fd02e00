' Shared licensing state and helpers for the add-in. Public fields hold the current licence
' objects, feature settings and UI text, and the functions work out where local licence storage
' lives and which server URI to use. Most branching reads ClsCommonLicensing.oLicenseType, so that
' model must be set before TrustedStorageFilesPath, GetURIofServer or DeleteTrustedStorageByType
' are called. Server URIs, client identity bytes and authorization tokens come from native DLL
' exports, and each wrapper turns any failure into an empty or Nothing result instead of throwing.
' The dialog helpers parent the licence forms to the host application's window when one can be
' found.
Imports System.Windows.Forms
Imports FNOWebServiceClient
Imports System.Web.Script.Serialization
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices

Module Common
    ''' <summary>
    ''' Ends in a slash, so an instance identifier can be appended directly to form a full address.
    ''' </summary>
    Public ServerURLFirstPart As String = "https://flex1360-uat.compliance.flexnetoperations.com/instances/"
    Public ServerPort As String = "7070"
    Public ResponseM As FlxDotNetClient.ICapabilityResponse
    Public FeatureCount As String
    Public FeatureCountAvailable As String
    Public acquiredLicense As FlxDotNetClient.ILicense
    Public DesiredFeatureName As String
    Public DesiredFeatureVersion As String
    Public licensing As FlxDotNetClient.ILicensing
    Public Success As Boolean
    Public ReturnSuccess As Boolean
    Public IsLicenseChnageValid As Boolean
    Public BorrowIntervalInMinutes As Integer = 15
    Public MaxBorrowPeriod As Integer = 30
    Public Auth_Token As cGenerateToken.Token
    Public MsgBoxCaption As String = "MDTools"

    Public oApp As Object

    Public AddInLoad As Boolean
    ''' <summary>
    ''' Names the vendor-string flag, but CheckBorrowAllowed matches its own literal
    ''' "ALLOW_BORROW:TRUE" rather than this constant.
    ''' </summary>
    Public Const BorrowFeatueSelector As String = "ALLOW_BORROW"

    Public MaxBorrowDays As Integer
    ''' <summary>
    ''' ANSI entry point that writes the locale value into the caller's preallocated string buffer
    ''' and returns the count of characters written, including the terminating null.
    ''' </summary>
    Public Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer
    Public Const LOCALE_USER_DEFAULT = &H400
    Public Const LOCALE_SSHORTDATE = &H1F ' short date format string
    Public DateFormat As String
    Public GetLicenseText As String = "Get License"
    Public ReleaseText As String = "Release"
    Public BorrowText As String = "Borrow"
    Public ReturnText As String = "Return"
    Public NetworkCloud As String = "Network, Cloud"
    Public NetworkLocal As String = "Network, Local"
    Public StandAlone As String = "Stand-Alone"
    Public Eval As String = "Evaluation"
    Public MaxSycnInterval As TimeSpan = TimeSpan.FromHours(72)
    Public ReadOnly LicenseServerSyncMsg As String = "License server not synchronized."
#Region "Client Identity - Pubind Client Identity Data File Name & Other Client Updated Related messages"
    Public FirstTime As Boolean = True
    Public RenewTimePeriod As Short = 30

#End Region

    ''' <summary>
    ''' Returns the folder for local licence files and creates it if missing, so callers can read or
    ''' write in it at once.
    ''' </summary>
    Function TrustedStorageFilesPath() As String
        Dim Folderpath As String = Nothing
        If ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkCloud Then
            ' Network models use the per-user roaming AppData folder, with separate NC and NL
            ' subfolders so each model keeps its own files.
            Folderpath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VEST\Embedded\" & MDToolsLicenseManagerSettings.Common.TrustedStorageLocationFolder & "\NC")
        ElseIf ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkLocal Then
            Folderpath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VEST\Embedded\" & MDToolsLicenseManagerSettings.Common.TrustedStorageLocationFolder & "\NL")
        ElseIf ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.StandAlone Then
            ' Stand-alone uses the machine-wide folder, but only when write permission is
            ' reported. Otherwise the user sees a message and Folderpath stays Nothing.
            If IsWritePermission = True Then
                Folderpath = GlobalSettingsPath
            Else
                MsgBox("Access Denied." & vbNewLine & "No Read/Write permission for common application Data folder.")
            End If

        End If
        ' Runs on every call, so even a read-only caller leaves the directory created.
        If System.IO.Directory.Exists(Folderpath) = False Then
            System.IO.Directory.CreateDirectory(Folderpath)
        End If
        Return Folderpath

    End Function

    ''' <summary>
    ''' Machine-wide CommonApplicationData location shared by every user, under the same settings
    ''' folder name with an SA suffix.
    ''' </summary>
    Public ReadOnly Property GlobalSettingsPath() As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\VEST\Embedded\" & MDToolsLicenseManagerSettings.Common.TrustedStorageLocationFolder & "\SA"
        End Get
    End Property

    ''' <summary>
    ''' Asks the runtime security manager whether write access to the shared folder is granted. Any
    ''' exception while checking counts as no permission.
    ''' </summary>
    ReadOnly Property IsWritePermission() As Boolean

        Get
            Dim FolderSecurity As System.Security.Permissions.FileIOPermission
            Dim FolderUsed As String = GlobalSettingsPath
            Try
                FolderSecurity = New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.Write, FolderUsed)
                If (System.Security.SecurityManager.IsGranted(FolderSecurity)) Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Native export that returns a pointer to an ANSI string. The pointer is only read here and is
    ''' never freed.
    ''' </summary>
    <DllImport("VESTClientURIs.dll", EntryPoint:="CLSClientURI", CallingConvention:=CallingConvention.Cdecl)>
    Private Function CLSClientURI(ByVal ServerInstanceID As String) As IntPtr
    End Function

    ''' <summary>
    ''' PtrToStringAnsi copies characters up to the first null and gives Nothing for a null pointer.
    ''' A missing DLL or entry point is caught and returns "".
    ''' </summary>
    Friend Function GetCLServerURI(ByVal ServerInstanceID As String) As String
        Dim nPtr As IntPtr
        Try
            nPtr = CLSClientURI(ServerInstanceID)
            Return System.Runtime.InteropServices.Marshal.PtrToStringAnsi(nPtr)
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' The native side writes into the caller's buffer through the pointer and receives the buffer
    ''' size by reference.
    ''' </summary>
    <DllImport("VESTClientURIs.dll", EntryPoint:="ClientIdentityData", CallingConvention:=CallingConvention.Cdecl)>
    Private Function ClientIdentityData(ByVal byteArray As IntPtr, ByRef size As Int32) As Int32
    End Function

    ''' <summary>
    ''' Allocates a byte buffer, pins it and lets the native export fill it. The whole allocated
    ''' array is returned, whatever size holds after the call.
    ''' </summary>
    Friend Function GetClientIdentityData() As Byte()
        Dim byteArray As Byte() = Nothing
        Try
            Dim size As Int32
            Try
                ' The setting is trimmed and compared case-insensitively, so only "Production" (in
                ' any case) selects the smaller buffer. Every other value selects the larger one.
                If Not Trim(MDToolsLicenseManagerSettings.Common.LicenseEnvironment).ToUpper = "Production".ToUpper Then
                    size = 4384
                Else
                    size = 4010
                End If
            Catch ex As Exception
                ' If reading the setting throws, the production size is used.
                size = 4010
            End Try

            byteArray = Array.CreateInstance(GetType(Byte), size)
            ' Pinning stops the garbage collector from moving the array while native code writes
            ' through its address.
            Dim gch As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(byteArray, System.Runtime.InteropServices.GCHandleType.Pinned)
            ClientIdentityData(gch.AddrOfPinnedObject(), size)
            gch.Free()
        Catch ex As Exception

        End Try
        Return byteArray
    End Function

    <DllImport("VESTClientURIs.dll", EntryPoint:="LLSClientURI", CallingConvention:=CallingConvention.Cdecl)>
    Private Function LLSClientURI(ByVal ServerName As String, ByVal Port As String) As IntPtr
    End Function

    ''' <summary>
    ''' Unlike its sibling wrappers, this returns Nothing rather than "" on failure, so callers
    ''' should test for both.
    ''' </summary>
    Friend Function GetLLServerURI(ByVal ServerName As String, Port As String) As String
        Dim nPtr As IntPtr
        Try
            nPtr = LLSClientURI(ServerName, Port)
            Return System.Runtime.InteropServices.Marshal.PtrToStringAnsi(nPtr)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Chooses the URI source by licence model. NetworkCloud passes ServerName as the instance ID,
    ''' NetworkLocal passes ServerName and Port, and StandAlone ignores both. Evaluation, or any
    ''' other model, falls through to Nothing.
    ''' </summary>
    Public Function GetURIofServer(Optional ServerName As String = Nothing, Optional Port As String = Nothing) As String
        If ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkCloud Then
            Return GetCLServerURI(ServerName)
        ElseIf ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkLocal Then
            Return GetLLServerURI(ServerName, Port)
        ElseIf ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.StandAlone Then
            Return GetSAServerURI()
        End If
        Return Nothing
    End Function

    <DllImport("VESTClientURIs.dll", EntryPoint:="SAClientURI", CallingConvention:=CallingConvention.Cdecl)>
    Private Function SAClientURI() As IntPtr
    End Function

    Friend Function GetSAServerURI() As String
        Dim nPtr As IntPtr
        Try
            nPtr = SAClientURI()
            Return System.Runtime.InteropServices.Marshal.PtrToStringAnsi(nPtr)
        Catch ex As Exception

        End Try
        Return ""
    End Function

    <DllImport("VESTAuthorizationForClient.dll", EntryPoint:="GetSyncURI", CallingConvention:=CallingConvention.Cdecl)>
    Private Function GetSyncURI(ByVal ServerName As String, ByVal Port As String, ByVal ServerInstanceID As String) As IntPtr
    End Function

    ''' <summary>
    ''' Passes server name, port and instance ID to the native export. Any failure returns "".
    ''' </summary>
    Friend Function GetSync_URI(ByVal ServerName As String, ByVal ServerPort As String, ByVal ServerInstanceID As String) As String

        Dim nPtr As IntPtr
        Try
            nPtr = GetSyncURI(ServerName, ServerPort, ServerInstanceID)
            Return System.Runtime.InteropServices.Marshal.PtrToStringAnsi(nPtr)
        Catch ex As Exception

        End Try
        Return ""
    End Function

    <DllImport("VESTAuthorizationForClient.dll", EntryPoint:="ServerInstanceURI", CallingConvention:=CallingConvention.Cdecl)>
    Private Function ServerInstanceURI(ByVal ServerName As String, ByVal Port As String) As IntPtr
    End Function

    ''' <summary>
    ''' Wraps the native instance-URI export with the same rule: a failure returns "".
    ''' </summary>
    Friend Function ServerInstance_URI(ByVal ServerName As String, ByVal ServerPort As String) As String
        Dim nPtr As IntPtr
        Try
            nPtr = ServerInstanceURI(ServerName, ServerPort)
            Return System.Runtime.InteropServices.Marshal.PtrToStringAnsi(nPtr)
        Catch ex As Exception

        End Try
        Return ""
    End Function

    <DllImport("VESTAuthorizationForClient.dll", EntryPoint:="GetAuthorizationToken", CallingConvention:=CallingConvention.Cdecl)>
    Private Function GetAuthorizationToken(ByVal ServerName As String, ByVal Port As String) As IntPtr
    End Function

    ''' <summary>
    ''' Returns the native token string as ANSI text, or "" if the call throws.
    ''' </summary>
    Friend Function VGetAuthorizationToken(ByVal ServerName As String, ByVal ServerPort As String) As String
        Dim nPtr As IntPtr
        Try
            nPtr = GetAuthorizationToken(ServerName, ServerPort)
            Return System.Runtime.InteropServices.Marshal.PtrToStringAnsi(nPtr)
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Case-insensitive substring test. For example, "x;allow_borrow:true" gives True, while
    ''' "ALLOW_BORROW:FALSE" or Nothing gives False.
    ''' </summary>
    Public Function CheckBorrowAllowed(VendorString As String) As Boolean
        Dim output As Boolean
        If VendorString IsNot Nothing Then
            If VendorString.ToUpper.Contains("ALLOW_BORROW:TRUE") Then

                output = True
            End If
        End If
        Return output
    End Function

    Public Sub DeleteTrustedStorageByType()
        Try

            ' Each TrustedStorageFilesPath call also creates the folder, so this check passes
            ' whenever the path resolves.
            If System.IO.Directory.Exists(TrustedStorageFilesPath) Then
                Dim info As New DirectoryInfo(TrustedStorageFilesPath)
                ' Deletes only the files at the top level, not subfolders. An error stops the loop
                ' silently, so later files may remain.
                For Each file In info.GetFiles()
                    file.Delete()
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only online activation queries the web service. Offline, it returns Nothing and leaves
    ''' ErrorMsg untouched.
    ''' </summary>
    Public Function GetExpiryDate(ActivationID As String, ActivateOnline As Boolean, Optional ByRef ErrorMsg As String = Nothing) As String
        Dim Msg As String
        If ActivateOnline Then
            Dim FNOServer As New FNOWebService
            Msg = FNOServer.GetExpiryDate(ActivationID, ErrorMsg, False)
            If Msg Is Nothing Then
                ErrorMsg = ErrorMsg
            End If
            FNOServer = Nothing
        Else
            Msg = Nothing
        End If

        Return Msg
    End Function

    ''' <summary>
    ''' Returns True only when the server's label maps to the selected model. Every other outcome
    ''' returns False and sets ErrorMsg.
    ''' </summary>
    Public Function ValidateEntitlementLicenseType(ActivationID As String, SelectedLicenseModel As ClsCommonLicensing.ClientLicensingModel, Optional ByRef ErrorMsg As String = Nothing) As Boolean
        Dim Msg As String
        Dim FNOServer As New FNOWebService
        Try

            Msg = FNOServer.GetLicenseType(ActivationID, ErrorMsg, False)
            If Msg IsNot Nothing Then
                Dim EntitlementActivatedLicenseType As ClsCommonLicensing.ClientLicensingModel = ClsCommonLicensing.ClientLicensingModel.Evaluation
                ' The server labels use " - " rather than the ", " of the module's display
                ' strings. An unrecognised label stays Evaluation, so it matches only an
                ' Evaluation selection.
                Select Case Msg
                    Case "Stand-Alone"
                        EntitlementActivatedLicenseType = ClsCommonLicensing.ClientLicensingModel.StandAlone
                    Case "Network - Cloud"
                        EntitlementActivatedLicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkCloud
                    Case "Network - Local"
                        EntitlementActivatedLicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkLocal
                End Select
                ' For example, "Network - Cloud" with NetworkCloud selected gives True, while the
                ' same label with StandAlone selected sets "Invalid Activation ID.".
                If EntitlementActivatedLicenseType = SelectedLicenseModel Then
                    Return True
                Else
                    ErrorMsg = "Invalid Activation ID."
                End If
            Else
                ErrorMsg = "Invalid Activation ID."
            End If
        Catch ex As Exception
            ErrorMsg = ex.Message
        End Try
        FNOServer = Nothing

        ' Nothing converts to False for a Boolean return.
        Return Nothing
    End Function

    ''' <summary>
    ''' Shows the form modally, owned by the host window when its handle can be found, so the dialog
    ''' stays above the host.
    ''' </summary>
    Friend Sub LicenseManagerShowDialog(ByVal oApp As Object, ByRef oLicenseManager As LicenseManager)
        If oApp Is Nothing Then
            oLicenseManager.ShowDialog()
        Else

            Dim hWnd As Long
            Try
                ' Late-bound call. It tries MainFrameHWND first and falls back to Frame.GetHwnd
                ' when the host object lacks that member.
                hWnd = oApp.MainFrameHWND
            Catch ex1 As Exception
                Try
                    hWnd = oApp.Frame.GetHwnd
                Catch ex As Exception
                    ' If neither member exists, the dialog opens without an owner.
                    oLicenseManager.ShowDialog()
                    Exit Sub
                End Try
            End Try

            oLicenseManager.ShowDialog(New MDToolsLicenseManagerSettings.GetWindow(hWnd))
        End If

    End Sub

    ''' <summary>
    ''' Same owner lookup as the overload above, applied to the options form.
    ''' </summary>
    Friend Sub LicenseManagerShowDialog(ByVal oApp As Object, ByRef oLicenseManager As LicenseOptionsMDTools)
        If oApp Is Nothing Then
            oLicenseManager.ShowDialog()
        Else

            Dim hWnd As Long
            Try
                hWnd = oApp.MainFrameHWND
            Catch ex1 As Exception
                Try
                    hWnd = oApp.Frame.GetHwnd
                Catch ex As Exception
                    oLicenseManager.ShowDialog()
                    Exit Sub
                End Try
            End Try

            oLicenseManager.ShowDialog(New MDToolsLicenseManagerSettings.GetWindow(hWnd))
        End If
    End Sub

    ''' <summary>
    ''' Reads the user's short-date pattern. For example, "M/d/yyyy" yields a return of 9, counting
    ''' the null, and Left keeps 8 characters.
    ''' </summary>
    Public Sub GetDateFormatFromSystem(ByRef DateFormat As String)
        ' Preallocates a 255-character buffer for the native call to write into.
        DateFormat = Space(255)
        Dim ReturnVal As Long = GetLocaleInfo(LOCALE_USER_DEFAULT, LOCALE_SSHORTDATE, DateFormat, Len(DateFormat))
        ' Cuts off the terminating null and the unused padding.
        DateFormat = Left(DateFormat, ReturnVal - 1)
    End Sub

    ''' <summary>
    ''' Labels the three capability operations: generate, process and send.
    ''' </summary>
    Public Enum RequestType
        generateCapabilityRequest
        processCapabilityResponse
        sendCapabilityRequest
    End Enum

    Public ReadOnly processingCapabilityResponse As String = "Processing capability response"
    Public ReadOnly acquiringLicense As String = "Acquiring license"
    Public ReadOnly emptyIdentity As String = _
    "License-enabled code requires client identity data," & vbCrLf & _
    "which you create with pubidutil and printbin -CS." & vbCrLf & _
    "See the User Guide for more information."
    ''' <summary>
    ''' Templates for String.Format, where {0} is the feature name and {1} the version.
    ''' </summary>
    Public ReadOnly attemptingAcquire As String = "Attempting to acquire license for feature '{0}' version '{1}'"
    Public ReadOnly licenseAcquired As String = "License acquisition for feature '{0}' version '{1}' successful"
    Public ReadOnly attemptingReturn As String = "Attempting to return license for feature '{0}' version '{1}'"
    Public ReadOnly attemptingAcquireF As String = "Attempting to acquire license for"
    Public ReadOnly licenseReturned As String = "License for feature '{0}' version '{1}' successfully returned"

    ''' <summary>
    ''' Enables TLS 1.0, 1.1 and 1.2 process-wide for ServicePointManager connections. It must run
    ''' before web-service calls to take effect on them.
    ''' </summary>
    Public Sub SetProtocol()
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
    End Sub
End Module
