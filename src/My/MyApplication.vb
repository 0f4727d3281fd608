' Prepares the application at startup by reading the file version, the saved font and language
' settings, and the language-specific XML files, then refuses to run alongside another instance.
' The calls must run in order: SetXMLFileName builds the three file paths, loadXmlFile loads them,
' and SetXMLMessage fills the message table from the messages file. Later code, including
' MessageOutPut's box titles, reads that table. A missing or unparsable XML file ends the program
' at once.
Imports System.Xml
Imports System.IO

Namespace My

    Partial Class MyApplication

        Private xmlMessagesDoc As Xml.XmlDocument
        Dim m_xmlMessagesFileName As String = ""

        Dim m_xmlItemsFileName As String = ""
        Dim m_xmlComboboxFileName As String = ""

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            Dim versionInfo As Diagnostics.FileVersionInfo = Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim tempVer As String = versionInfo.FileVersion
            CONSTVER = CONSTVER & tempVer.Substring(0, tempVer.Length - 2)
            m_newFont = My.Settings.Font
            m_Language = My.Settings.Language
            m_prtNewFont = My.Settings.prtFont
            ' The language folders and the log lie beside the program, however it was started.
            Directory.SetCurrentDirectory(Path.GetDirectoryName(versionInfo.FileName))

            m_Chinese = m_Language.Equals("Chinese")
            ' Directory.Exists takes a relative path here, so this check depends on the current
            ' directory having been set just above.
            If Not Directory.Exists(m_Language) Then
                m_Language = "English"
                m_Chinese = False
                My.Settings.Language = "English"
            End If
            ' The order matters: the paths must exist before loading, and the document must be
            ' loaded before its settings are read.
            SetXMLFileName(m_Language)
            loadXmlFile()
            SetXMLMessage()


            Dim procName As String = Process.GetCurrentProcess.ProcessName
            ' The count includes this process, so more than one means another copy with the same
            ' process name is already running.
            Dim nProcCount As Integer = Process.GetProcessesByName(procName).Length
            If nProcCount > 1 Then
                ' The fatal level logs the text and shows it in a box, and End then stops the
                ' program before any form opens.
                MessageOutPut(GetXMLMessage("DiagnosticsProcess"), MsgLvl.err_fatal)
                End
            End If

        End Sub

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
        End Sub
        Private Sub SetXMLFileName(ByVal mLanguages As String)
            Try
                ' The paths are relative to the language folder in the current directory, for
                ' example "English\Messages.XML".
                m_xmlMessagesFileName = IO.Path.Combine(mLanguages, "Messages.XML")

                m_xmlItemsFileName = IO.Path.Combine(mLanguages, "Itemes.XML")
                m_xmlComboboxFileName = IO.Path.Combine(mLanguages, "ComboboxGroup.XML")
            Catch ex As Exception
                MessageOutPut(ex.Message, MsgLvl.err_fatal)
            End Try
        End Sub
        Private Sub SetXMLMessage()
            Dim xmlElem As XmlElement
            Try
                Dim xmlNode As XmlNode
                If Not ((xmlMessagesDoc Is Nothing)) Then

                    ' Reads every setting element anywhere in the document and maps its name
                    ' attribute to its value attribute.
                    For Each xmlNode In xmlMessagesDoc.SelectNodes("//setting")
                        xmlElem = CType(xmlNode, XmlElement)
                        ' A repeated name keeps its first text.
                        If Not m_MessageHashtable.ContainsKey(xmlElem.GetAttribute("name")) Then m_MessageHashtable.Add(xmlElem.GetAttribute("name"), xmlElem.GetAttribute("value"))
                    Next
                End If
            Catch ex As Exception
                MessageOutPut(ex.Message, MsgLvl.err_fatal)
            End Try
        End Sub

        Private Sub loadXmlFile()
            Try
                ' A document that already exists is reused and reloaded, not replaced.
                If xmlMessagesDoc Is Nothing Then
                    xmlMessagesDoc = New Xml.XmlDocument
                End If
                If File.Exists(m_xmlMessagesFileName) Then
                    xmlMessagesDoc.Load(m_xmlMessagesFileName)
                Else
                    ' The title is fixed English text because the message table is only filled
                    ' after this method returns.
                    MsgBox("The XML configuration file (" & m_xmlMessagesFileName & ") does not exist.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "PXF Loader")
                    End
                End If
                If xmlItemsDoc Is Nothing Then
                    xmlItemsDoc = New Xml.XmlDocument
                End If
                If File.Exists(m_xmlItemsFileName) Then
                    xmlItemsDoc.Load(m_xmlItemsFileName)
                Else
                    MsgBox("The XML configuration file (" & m_xmlItemsFileName & ") does not exist.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "PXF Loader")
                    End
                End If
                If xmlComboboxDoc Is Nothing Then
                    xmlComboboxDoc = New Xml.XmlDocument
                End If
                If File.Exists(m_xmlComboboxFileName) Then
                    xmlComboboxDoc.Load(m_xmlComboboxFileName)
                Else
                    MsgBox("The XML configuration (" & m_xmlComboboxFileName & ") file does not exist.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "PXF Loader")
                    End
                End If
            Catch ex As Exception
                ' A file that does not parse ends the program, as a missing one does.
                MessageOutPut(ex.Message, MsgLvl.err_fatal)
                End
            End Try
        End Sub

        ''' <summary>
        ''' Level 1 only logs, levels 2 and 3 log and show a critical box, and any other level shows
        ''' an information box without logging. Box titles come from the message table.
        ''' </summary>
        Private Sub MessageOutPut(ByVal msg As String, ByVal mFlag As Integer)
            Select Case mFlag
                Case 1
                    LogWrite(msg)
                Case 2
                    LogWrite(msg)
                    MsgBox(msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, GetXMLMessage("FormTitle"))
                Case 3
                    LogWrite(msg)
                    MsgBox(msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, GetXMLMessage("FormTitle"))


                Case Else
                    MsgBox(msg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GetXMLMessage("FormTitle"))

            End Select
        End Sub

        
    End Class

End Namespace
