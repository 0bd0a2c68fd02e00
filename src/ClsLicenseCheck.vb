' Works out which licensing model the add-in runs under, and checks out, rechecks and returns a
' feature license through a cloud licensing helper. Shared results are kept on Common and on the
' ClsCommonLicensing module. The constructor copies the feature and server details into Common and
' fills blank values from My.Settings. Each check method then maps the stored type string to a
' ClientLicensingModel, publishes it in oLicenseType and hands it back by reference. The later
' calls, CheckLicenseOnCommandRun and ReturnLicnese, depend on Common.licensing,
' Common.acquiredLicense and InstClSCloudLicense having been set by an earlier check.
Imports FlxDotNetClient
Imports MDToolsLicenseManagerSettings
Imports VestLocalization
Imports Microsoft.Win32
Imports System.Web.Script.Serialization

''' <summary>
''' One instance holds the resolved server, port and type strings taken at construction, so later
''' changes to the settings library are not seen by an existing instance.
''' </summary>
Public Class MDToolsLicenseCheck
    ''' <summary>
    ''' Replaced with a new helper on every check that reaches the server step, and reused by
    ''' ReturnLicnese to check the license in.
    ''' </summary>
    Dim InstClSCloudLicense As cCloudLicensingFuntions
    Dim ResManager As New VestLocalization.ResManager
    Dim sServerID As String
    Dim sPortNumber As String
    Dim sLicenseType As String


#Region "=============== Sub New ================"
    ''' <summary>
    ''' Order matters here: the feature values and caption are copied first, then the server, port
    ''' and type are resolved, and only then is SetProtocol called.
    ''' </summary>
    Sub New()
        Common.DesiredFeatureName = MDToolsLicenseManagerSettings.Common.DesiredFeatureName
        Common.DesiredFeatureVersion = MDToolsLicenseManagerSettings.Common.DesiredFeatureVersion
        Common.MsgBoxCaption = MDToolsLicenseManagerSettings.Common.MsgBoxCaption
        sServerID = MDToolsLicenseManagerSettings.Common.ServerID
        sPortNumber = MDToolsLicenseManagerSettings.Common.PortNumber
        sLicenseType = MDToolsLicenseManagerSettings.Common.LicenseType

        ' An empty server ID, or one equal to the development host name ignoring case and
        ' surrounding spaces, is replaced by the user setting LicenseInstanceID. The replacement
        ' is written back to the settings library as well, so both places hold the same value.
        If sServerID Is Nothing OrElse sServerID = "" Then
            MDToolsLicenseManagerSettings.Common.ServerID = My.Settings.LicenseInstanceID
            sServerID = MDToolsLicenseManagerSettings.Common.ServerID
        ElseIf sServerID.Trim().ToUpper() = "dev-host.example".ToUpper().Trim() Then
            MDToolsLicenseManagerSettings.Common.ServerID = My.Settings.LicenseInstanceID
            sServerID = MDToolsLicenseManagerSettings.Common.ServerID
        End If

        ' A blank port falls back to LicenseInstancePort, whose default is 7070.
        If sPortNumber Is Nothing Or sPortNumber = "" Then
            MDToolsLicenseManagerSettings.Common.PortNumber = My.Settings.LicenseInstancePort
            sPortNumber = MDToolsLicenseManagerSettings.Common.PortNumber
        End If

        ' A blank type, or the literal "0" after trimming, falls back to the LicenseType setting,
        ' so with default settings "0" becomes "Evaluation".
        If sLicenseType Is Nothing Or sLicenseType = "" Then
            MDToolsLicenseManagerSettings.Common.LicenseType = My.Settings.LicenseType
            sLicenseType = MDToolsLicenseManagerSettings.Common.LicenseType
        ElseIf sLicenseType.Trim().ToString() = "0".Trim() Then
            MDToolsLicenseManagerSettings.Common.LicenseType = My.Settings.LicenseType
            sLicenseType = MDToolsLicenseManagerSettings.Common.LicenseType
        End If
        Common.SetProtocol()
    End Sub
#End Region
    ''' <summary>
    ''' Write-only hook through which the host hands over its application object, which is stored in
    ''' Common.oApp for use as the dialog owner.
    ''' </summary>
    Public WriteOnly Property Application() As Object
        Set(ByVal value As Object)
            Common.oApp = value
        End Set
    End Property

#Region "============ Declare License Check Functions ================"

    ''' <summary>
    ''' Asks the helper whether the feature is already borrowed, updating Common.acquiredLicense by
    ''' reference. It returns True only on a positive answer; an empty server ID, missing feature
    ''' details or any exception leave the VB default of False.
    ''' </summary>
    Public Function CheckIfLicenseIsBorrowed(ByRef LicenseType As ClsCommonLicensing.ClientLicensingModel) As Boolean
        If UCase(sLicenseType) = UCase(Common.NetworkCloud) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkCloud
        ElseIf UCase(sLicenseType) = UCase(Common.NetworkLocal) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkLocal
            ' Only the network-local model copies the port into Common.ServerPort before
            ' contacting the server.
            Common.ServerPort = sPortNumber
        ElseIf UCase(sLicenseType) = UCase(Common.StandAlone) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.StandAlone
        Else
            LicenseType = ClsCommonLicensing.ClientLicensingModel.Evaluation
        End If
        ' Publishing the model here lets the dialog and other callers read the same value this
        ' method returns through LicenseType.
        ClsCommonLicensing.oLicenseType = LicenseType

        Try
            If sServerID IsNot Nothing And sServerID <> "" Then
                InstClSCloudLicense = New cCloudLicensingFuntions(sServerID)

                If Common.DesiredFeatureName IsNot Nothing And Common.DesiredFeatureVersion IsNot Nothing Then
                    If InstClSCloudLicense.IsLicenseBorrowed(Common.DesiredFeatureName, Common.DesiredFeatureVersion, Common.acquiredLicense) Then
                        Return True
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Tries to acquire the license only when none is held yet. It returns True or False from that
    ''' attempt, and returns the default False when a license is already held, without calling the
    ''' server.
    ''' </summary>
    Public Function CheckIfLicenseIsAlreadyExists(ByRef LicenseType As ClsCommonLicensing.ClientLicensingModel) As Boolean
        'using this code when we have to check the license is checkedout by user..But he dont pickup
        If UCase(sLicenseType) = UCase(Common.NetworkCloud) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkCloud
        ElseIf UCase(sLicenseType) = UCase(Common.NetworkLocal) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkLocal
            Common.ServerPort = sPortNumber
        ElseIf UCase(sLicenseType) = UCase(Common.StandAlone) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.StandAlone
        Else
            LicenseType = ClsCommonLicensing.ClientLicensingModel.Evaluation
        End If
        ClsCommonLicensing.oLicenseType = LicenseType
        If Common.acquiredLicense Is Nothing Then
            InstClSCloudLicense = New cCloudLicensingFuntions(sServerID)
            ' Common.licensing is created here and is later needed by CheckLicenseOnCommandRun,
            ' which does nothing while it is Nothing.
            Common.licensing = InstClSCloudLicense.GetNewLicensing()

            Dim infoMessage As String
            ' A Nothing result means acquisition failed; the explanatory message in infoMessage is
            ' discarded.
            Common.acquiredLicense = cCloudLicensingFuntions.AcquireLicense(Common.DesiredFeatureName, Common.DesiredFeatureVersion, Common.licensing, infoMessage)

            If Not Common.acquiredLicense Is Nothing Then
                Return True
            Else
                Return False
            End If
        End If

    End Function


    ''' <summary>
    ''' Check-out is attempted only for the two network models. StandAlone and Evaluation fall
    ''' through to False even with a valid server ID, as does any exception.
    ''' </summary>
    Function CheckLicense(ByRef LicenseType As ClsCommonLicensing.ClientLicensingModel) As Boolean
        If UCase(sLicenseType) = UCase(Common.NetworkCloud) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkCloud
        ElseIf UCase(sLicenseType) = UCase(Common.NetworkLocal) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkLocal
            Common.ServerPort = sPortNumber
        ElseIf UCase(sLicenseType) = UCase(Common.StandAlone) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.StandAlone
        Else
            LicenseType = ClsCommonLicensing.ClientLicensingModel.Evaluation
        End If
        ClsCommonLicensing.oLicenseType = LicenseType

        Try
            If sServerID IsNot Nothing And sServerID <> "" Then
                InstClSCloudLicense = New cCloudLicensingFuntions(sServerID)

                If Common.DesiredFeatureName IsNot Nothing And Common.DesiredFeatureVersion IsNot Nothing Then
                    Dim infoMessage As String

                    ' oLicenseType was set a few lines above from the same mapping, so this test
                    ' follows the LicenseType just returned.
                    If ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkCloud Or ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkLocal Then
                        If InstClSCloudLicense.AcivateOnlineAndCheckOut(Common.DesiredFeatureName, Common.DesiredFeatureVersion, infoMessage, Common.acquiredLicense) Then
                            Return True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Called per command. With no license held it acquires one if Common.licensing and its manager
    ''' exist. With a valid license it acquires again to refresh it. Every exception is swallowed
    ''' and the result stays False.
    ''' </summary>
    Public Function CheckLicenseOnCommandRun() As Boolean
        Dim infoMessage As String
        Dim QlmInfo As String
        CheckLicenseOnCommandRun = False
        Try
            ' The first branch sets the result and carries on, while the refresh branch returns at
            ' once on success.
            If Common.acquiredLicense Is Nothing Then
                Try
                    If Common.licensing IsNot Nothing Then
                        If Common.licensing.LicenseManager IsNot Nothing Then
                            Common.acquiredLicense = cCloudLicensingFuntions.AcquireLicense(Common.DesiredFeatureName, Common.DesiredFeatureVersion, Common.licensing, infoMessage)
                            If (Not Common.acquiredLicense Is Nothing) Then
                                CheckLicenseOnCommandRun = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            ElseIf Common.acquiredLicense.IsValid Then
                Try
                    If Common.licensing IsNot Nothing Then
                        If Common.licensing.LicenseManager IsNot Nothing Then
                            ' The refreshed result overwrites acquiredLicense, so a Nothing here
                            ' also clears the previously held license.
                            Common.acquiredLicense = cCloudLicensingFuntions.AcquireLicense(Common.DesiredFeatureName, Common.DesiredFeatureVersion, Common.licensing, QlmInfo)
                            If (Not Common.acquiredLicense Is Nothing) Then
                                Return True
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
            Finalize()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Checks the held license back in for any model except StandAlone, and returns True only when
    ''' the helper reports success. Unlike the check methods, this one does not copy the port into
    ''' Common.ServerPort.
    ''' </summary>
    Public Function ReturnLicnese(ByRef LicenseType As ClsCommonLicensing.ClientLicensingModel) As Boolean

        If UCase(sLicenseType) = UCase(Common.NetworkCloud) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkCloud
        ElseIf UCase(sLicenseType) = UCase(Common.NetworkLocal) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkLocal
        ElseIf UCase(sLicenseType) = UCase(Common.StandAlone) Then
            LicenseType = ClsCommonLicensing.ClientLicensingModel.StandAlone
        Else
            LicenseType = ClsCommonLicensing.ClientLicensingModel.Evaluation
        End If
        ClsCommonLicensing.oLicenseType = LicenseType

        Dim infoMessage As String
        ' The URI is built from the server ID and port resolved in the constructor.
        Dim uriOfServer As String = Common.GetURIofServer(sServerID, sPortNumber)

        If (ClsCommonLicensing.oLicenseType <> ClsCommonLicensing.ClientLicensingModel.StandAlone) Then
            If InstClSCloudLicense.CheckIn(uriOfServer, Common.licensing, Common.DesiredFeatureName, Common.DesiredFeatureVersion, Common.acquiredLicense, infoMessage, True) Then
                Return True
            End If
        End If
    End Function

#End Region

    ''' <summary>
    ''' Resets the shared timer option to DoNothing and the model to Evaluation before showing the
    ''' license dialog. Whatever the dialog leaves in the module is copied back to the caller, so
    ''' cancelling or closing yields DoNothing and Evaluation.
    ''' </summary>
    Public Sub ShowLicenseOption(ByRef ParamTimerOptions As ClsCommonLicensing.TimerOptions, ByRef LicenseType As ClsCommonLicensing.ClientLicensingModel, ByVal OnAddinLoad As Boolean)
        ClsCommonLicensing.oTimerOptions = ClsCommonLicensing.TimerOptions.DoNothing
        ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.Evaluation
        Dim licenseMngr As New LicenseManager
        Common.AddInLoad = OnAddinLoad

        If Not licenseMngr Is Nothing Then
            ' On add-in load the dialog opens on the evaluation group with a "could not find
            ' license" header and a Continue button. Otherwise Continue is hidden.
            If OnAddinLoad Then

                licenseMngr.CollapsibleGrpBox1.NetworkName = Common.Eval
                licenseMngr.CollapsibleGrpBox1.lblLicenseHeader.Text = ResManager.GetString("Couldnotfindlicense") + ResManager.GetString("UseMDToolsinevaluationmode")
                licenseMngr.CollapsibleGrpBox1.BtnContinue.Visible = True
            Else
                licenseMngr.CollapsibleGrpBox1.BtnContinue.Visible = False
            End If

            ' The dialog is expected to update oTimerOptions and oLicenseType before it returns;
            ' they are read right after.
            Common.LicenseManagerShowDialog(Common.oApp, licenseMngr)
            licenseMngr = Nothing

            ParamTimerOptions = ClsCommonLicensing.oTimerOptions
            LicenseType = ClsCommonLicensing.oLicenseType
        End If
    End Sub

#Region "========= WriteToLog TxtFile =========="
    ''' <summary>
    ''' Appends one timestamped line to a fixed log file, ignoring any I/O failure such as a missing
    ''' folder.
    ''' </summary>
    Private Sub WriteToLog(ByVal txtToWrite As String)

        Dim filepath As String
        Try
            filepath = "C:\Logs\Lic.log"
            Using w As New System.IO.StreamWriter(filepath, True)
                ' The 12-hour format gives lines such as "[03:07:09.045 PM]" followed by a tab and
                ' the text; no date is written.
                w.WriteLine("[" + Now.ToString("hh:mm:ss.fff tt") + "]" + vbTab + txtToWrite)

            End Using
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class

Namespace My

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the single settings instance so it can be reached from several
        ''' threads.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Server ID used by the constructor when the settings library gives none; its default is
        ''' empty.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LicenseInstanceID() As String
            Get
                Return CType(Me("LicenseInstanceID"),String)
            End Get
            Set
                Me("LicenseInstanceID") = value
            End Set
        End Property

        ''' <summary>
        ''' Type string used when the library gives none or "0"; its default is "Evaluation", which
        ''' maps to the Evaluation model.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Evaluation")>  _
        Public Property LicenseType() As String
            Get
                Return CType(Me("LicenseType"),String)
            End Get
            Set
                Me("LicenseType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7070")>  _
        Public Property LicenseInstancePort() As String
            Get
                Return CType(Me("LicenseInstancePort"),String)
            End Get
            Set
                Me("LicenseInstancePort") = value
            End Set
        End Property

        ''' <summary>
        ''' Integer setting with a default of 15.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("15")>  _
        Public Property BorrowInterval() As Integer
            Get
                Return CType(Me("BorrowInterval"),Integer)
            End Get
            Set
                Me("BorrowInterval") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property SALicenseInstanceID() As String
            Get
                Return CType(Me("SALicenseInstanceID"),String)
            End Get
            Set
                Me("SALicenseInstanceID") = value
            End Set
        End Property

        ''' <summary>
        ''' Integer setting with a default of 30.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property MaxBorrowIntervalInDays() As Integer
            Get
                Return CType(Me("MaxBorrowIntervalInDays"),Integer)
            End Get
            Set
                Me("MaxBorrowIntervalInDays") = value
            End Set
        End Property
    End Class
End Namespace

''' <summary>
''' Module-level state shared between the check class and the license dialog, through which the
''' dialog's result reaches ShowLicenseOption.
''' </summary>
Public Module ClsCommonLicensing


    ''' <summary>
    ''' Tells the caller what to do with its timer after the license dialog closes.
    ''' </summary>
    Public Enum TimerOptions
        RestartTimer = 0
        StopTimer = 1
        DoNothing = 2 'This case arises when we hit cancle or exit button from LicenseManager 
    End Enum

    ''' <summary>
    ''' The check methods map every type string other than the three named models to Evaluation.
    ''' </summary>
    Public Enum ClientLicensingModel
        NetworkCloud = 0
        NetworkLocal = 1
        StandAlone = 2
        Evaluation = 3
    End Enum

    ''' <summary>
    ''' Last published values; each check method overwrites oLicenseType, and ShowLicenseOption
    ''' resets both before opening the dialog.
    ''' </summary>
    Public oTimerOptions As TimerOptions
    Public oLicenseType As ClientLicensingModel

End Module
