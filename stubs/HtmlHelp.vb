' Stand-in for the desktop's HTML help viewer, which cannot be had here. Init keeps what it is
' given, display writes the topic to standard output on one line, close ends it.
Namespace AspenTech.HtmlHelp.StrongNameInvoke

    Public Class HtmlHelpStrongNameInvoker
        Private m_Settings As Object()

        Public Sub HtmlHelpInitWrap(ByVal appName As String, ByVal externalVersion As String, ByVal internalVersion As String,
                                    ByVal helpFile As String, ByVal title As String, ByVal extractorPath As String, ByVal flag As Boolean)
            m_Settings = New Object() {appName, externalVersion, internalVersion, helpFile, title, extractorPath, flag}
        End Sub

        Public Sub HtmlHelpDisplayTopicWrap(ByVal topic As String)
            System.Console.Out.WriteLine(topic)
            System.Console.Out.Flush()
        End Sub

        Public Sub HtmlHelpCloseWrap()
            m_Settings = Nothing
        End Sub
    End Class

End Namespace
