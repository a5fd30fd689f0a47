Namespace EEHTMLHelp

'''<summary>
''' Class HelpVersioning - merely hold versioning information
'''</summary>
Public Class HelpVersioning
    '
    ' Constants
    '
    Public Const helpString As String = "HELP"

    Public Const EE_APP_EXTERNAL_VERSION As String = "V12.0"
    ''' <summary>
    ''' Also used in the registry key path built in InitHTMLHelp.
    ''' </summary>
    Public Const EE_APP_INTERNAL_VERSION As String = "40.0"
    '
    ' Application names
    '
    Public Const EE_ACCE_APP_NAME As String = "Aspen Capital Cost Estimator"
    Public Const EE_AICE_APP_NAME As String = "Aspen In-Plant Cost Estimator"
    Public Const EE_APEA_APP_NAME As String = "Aspen Process Economic Analyzer"
    '
End Class ' HelpVersioning

'''<summary>
''' Class EEHelp - Help our thick Dialog
'''</summary>
Public Class EEHelp
    '
    ' Private vars
    '
    Private htmlHelpMan As AspenTech.HtmlHelp.StrongNameInvoke.HtmlHelpStrongNameInvoker

    '''<summary>
    ''' Public Constructors
    '''</summary>
    Public Sub New()
        htmlHelpMan = New AspenTech.HtmlHelp.StrongNameInvoke.HtmlHelpStrongNameInvoker
    End Sub

    '''<summary>
    ''' CALL HTML HELP INITIALIZATION
    '''</summary>
    Public Sub InitHTMLHelp(ByVal strFileName As String)
        '
        ' Make sure we dynamically declared the HTML HELP object
        '
        If htmlHelpMan Is Nothing Then
            Exit Sub
        End If
        '
        ' Get install dir for Htmlhelp extractor.dll from the registry
        '
        Dim htmlHelpExtractorPath As String
        Dim strValue As String
        Dim objUsrRegKey As Microsoft.Win32.RegistryKey
        ' The internal version fills both {0} slots, so changing EE_APP_INTERNAL_VERSION moves the
        ' key this reads.
        strValue = String.Format("Software\AspenTech\Aspen Icarus Products\{0}\Kbase {0}\InstallDir",
                                HelpVersioning.EE_APP_INTERNAL_VERSION)


        Try
            ' A missing key returns Nothing and leaves help uninitialized without any message;
            ' errors raised while opening the key are shown in the message box below.
            objUsrRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(strValue, True)
            If Not objUsrRegKey Is Nothing Then
                ' If the value is absent, Nothing is passed on as the extractor path.
                htmlHelpExtractorPath = objUsrRegKey.GetValue("HtmlHelpExtractor")
                objUsrRegKey.Close()
                objUsrRegKey = Nothing
                htmlHelpMan.HtmlHelpInitWrap(HelpVersioning.EE_ACCE_APP_NAME, HelpVersioning.EE_APP_EXTERNAL_VERSION,
                                            HelpVersioning.EE_APP_INTERNAL_VERSION, strFileName,
                                            HelpVersioning.EE_ACCE_APP_NAME, htmlHelpExtractorPath, False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Registry Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        '
    End Sub

    '''<summary>
    ''' CALL THE HTML HELP UNINITIALIZATION ROUTINE
    '''</summary>
    Public Sub CloseHTMLHelp()
        '
        If Not htmlHelpMan Is Nothing Then
            '
            htmlHelpMan.HtmlHelpCloseWrap()
            ' Clearing the invoker turns later display and close calls into no-ops, and
            ' InitHTMLHelp then exits early, so a closed instance cannot be reopened.
            htmlHelpMan = Nothing
            '
        End If
    End Sub


    '''<summary>
    ''' CALL HTML HTML HELP DISPLAY
    '''</summary>
    Public Sub DisplayHTMLHelp(ByVal strHelpTopic As String)
        '
        If Not htmlHelpMan Is Nothing Then
            htmlHelpMan.HtmlHelpDisplayTopicWrap(strHelpTopic)
        End If
        '
    End Sub

End Class ' EEHelp


End Namespace
