' Keeps a list of proxy servers in an XML file next to the executable and shows it both in an
' editable grid and as items in the tray menu. Choosing an item or command runs the external
' setProxy program. Load creates the file if it is missing and builds both lists from it. Save
' rewrites the file from the grid, then rebuilds both lists. CurrentProxy is shared by every
' handler as "server:port", or as the label of the disable or auto-detect command. Handlers match
' it against each menu item's tooltip and show the match in bold.
Imports System.Xml, System.Windows.Forms

Public Class frmMain
    ''' <summary>
    ''' Every read and write goes through this path, and each AddServer call loads and saves the
    ''' whole file again.
    ''' </summary>
    Public DataPath As String = My.Application.Info.DirectoryPath & "\ProxyData.xml"
    Public CurrentProxy As String = ""
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Load all data
        If IO.File.Exists(DataPath) = False Then
            'Create New Data File
            Dim strSource As String = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & "?>" & vbCrLf & _
                                      "<AppSettings />"
            ' Writing an empty AppSettings root means BuildProxyList finds the root it needs, with
            ' no entries.
            My.Computer.FileSystem.WriteAllText(DataPath, strSource, False)
        Else
            ' Only an existing data file starts in the tray; on first run the form stays visible
            ' so the list can be filled in.
            ' Hidden once the program has shown the form; Mono hangs when Load minimizes it.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Hide)) 'Show in Tray
        End If
        'Build Proxy List
        BuildProxyList()
        ' This must follow BuildProxyList, because it bolds menu items that only exist once the
        ' list is built.
        checkCurrent()
    End Sub
    ''' <summary>
    ''' Asks the system for its proxy. If one is reported, it stores it in CurrentProxy and bolds
    ''' the item whose tooltip matches. With no proxy, CurrentProxy and the fonts are left as they
    ''' are.
    ''' </summary>
    Private Sub checkCurrent()
        If getCurrentProxy() <> "" Then
            ' Static fonts are created on the first call that finds a proxy and are reused on
            ' every later call.
            Static normalFont As New Font(objServerList.Font, FontStyle.Regular)
            Static boldFont As New Font(objServerList.Font, FontStyle.Bold)
            CurrentProxy = getCurrentProxy()
            For Each item As ToolStripItem In objServerList.Items
                If item.ToolTipText = CurrentProxy Then
                    item.Font = boldFont
                Else
                    item.Font = normalFont
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' SaveData calls this first so the old entries are dropped before every valid grid row is
    ''' added again.
    ''' </summary>
    Private Sub ResetDataFile()
        If IO.File.Exists(DataPath) Then
            My.Computer.FileSystem.DeleteFile(DataPath)
        End If
        'Create New Data File
        Dim strSource As String = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & "?>" & vbCrLf & _
                                  "<AppSettings />"
        My.Computer.FileSystem.WriteAllText(DataPath, strSource, False)
    End Sub
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Setting WindowState to Minimized, as Save & Hide does, arrives here, which hides the
        ' form so only the tray icon remains.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
            Me.ShowInTaskbar = False
        Else
            ' Any state other than minimized, as set by the Show command or a double click on the
            ' tray icon, brings the form back centred and in the taskbar.
            Me.ShowInTaskbar = True
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Show()
        End If
    End Sub
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' Mono's NotifyIcon is not disposed with the form's components; left to its finalizer,
        ' it keeps the ended program from exiting.
        objTray.Dispose()
        Me.Close()
    End Sub
    Private Sub mnuShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShow.Click
        Me.WindowState = FormWindowState.Normal
        Me.Show()
    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'On Click Save Buttom...reset file and save
        SaveData()
        Me.Hide()
        ' Hide alone would keep the normal state; setting Minimized goes through the Resize
        ' handler, which also removes the taskbar button.
        Me.WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' Sorting descending first is needed because AddServer prepends each element. Rows B, A are
    ''' written B then A and end up in the file as A, B. After saving, the grid and menu are rebuilt
    ''' from the file, so rows rejected here disappear from both.
    ''' </summary>
    Private Sub SaveData()
        'Reset Data File
        ResetDataFile()
        'Loop each Row and Save Values
        Dim strCell1 As String = "" 'Description
        Dim strCell2 As String = "" 'Server
        Dim strCell3 As String = "" 'Port
        'Sort Data
        objList.Sort(objList.Columns(0), System.ComponentModel.ListSortDirection.Descending)
        For Each row As DataGridViewRow In objList.Rows

            ' A row with an empty description is skipped entirely, although BuildProxyList would
            ' fall back to the server name.
            If row.Cells(0).Value <> "" Then
                'Clean Data
                strCell1 = Clean(row.Cells(0).Value, "")
                strCell2 = Clean(row.Cells(1).Value, "s")
                strCell3 = Clean(row.Cells(2).Value, "n")

                ' All three values must survive cleaning. A port of "80a" becomes "80" and is
                ' kept; a port of "abc" becomes empty and the row is dropped.
                If strCell1 <> "" And strCell2 <> "" And strCell3 <> "" Then
                    AddServer(strCell1, strCell2, strCell3)
                End If
            End If
        Next
        'Rebuild List
        objList.Sort(objList.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        BuildProxyList()
    End Sub
    Private Function getCurrentProxy() As String
        'To check current set proxy
        Dim strProxy As String = ""
        Dim iProxy As System.Net.IWebProxy = System.Net.WebRequest.DefaultWebProxy
        Dim u As Uri = New Uri("http://www.google.com")
        strProxy = iProxy.GetProxy(u).ToString
        If strProxy <> "" Then
            strProxy = Replace(strProxy, "http://", "")
            strProxy = Replace(strProxy, "https://", "")
            strProxy = Replace(strProxy, "/", "")
        End If
        'Disable Proxy is actually set and returns the site's URL to it self
        If strProxy = "www.google.com" Then
            strProxy = ""
        End If
        Return strProxy
    End Function
    ''' <summary>
    ''' Removes characters that would break the stored data or the "server:port" text, then trims
    ''' the result.
    ''' </summary>
    Private Function Clean(ByVal strVal As String, ByVal dataType As String) As String
        'Remove not allowed chars from Data
        Select Case LCase(dataType)
            Case Is = "n" 'Numeric
                Dim i As Integer
                ' Walks backwards and removes every copy of each rejected character at once. The
                ' index may then run past the shortened text. Mid then returns empty text, which
                ' Replace leaves unchanged. For "8a0a": at 4, "a" goes, giving "80"; at 3 nothing
                ' is found; 0 and 8 are kept.
                For i = Len(strVal) To 1 Step -1
                    If Not IsNumeric(Mid(strVal, i, 1)) Then
                        strVal = Replace(strVal, Mid(strVal, i, 1), "")
                    End If
                Next
            Case Is = "s" 'Server Name Cleaning
                strVal = Replace(strVal, " ", "")
                ' Colons are removed because the colon separates server and port in the tooltip
                ' and the setProxy argument.
                strVal = Replace(strVal, ":", "")
                strVal = Replace(strVal, "'", "")
                strVal = Replace(strVal, Chr(34), "")
            Case Else 'Text Cleaning
                strVal = Replace(strVal, ":", "")
                strVal = Replace(strVal, "'", "")
                strVal = Replace(strVal, Chr(34), "")
        End Select
        Return Trim(strVal)
    End Function
    ''' <summary>
    ''' Clears both lists and refills them in file order, one grid row and one menu item per child
    ''' of the root. Items matching CurrentProxy are bolded.
    ''' </summary>
    Private Sub BuildProxyList()
        'Load List on Form Load and after save
        objList.Rows.Clear()
        objServerList.Items.Clear()
        Dim boldFont As New Font(objServerList.Font, FontStyle.Bold)
        'Load Xml
        Dim objXml As XmlDocument = New XmlDocument()
        objXml.Load(DataPath)
        Dim objNodes As XmlNode = objXml.DocumentElement.SelectSingleNode("/AppSettings")
        Dim strDesc As String = "" 'Helper
        For Each element As XmlNode In objNodes.ChildNodes
            Try
                ' A missing desc attribute makes the lookup return nothing, so reading Value
                ' throws. The handler leaves strDesc empty, which sends it to the server-name
                ' fallback.
                strDesc = element.Attributes("desc").Value
            Catch ex As Exception
                'Just in case of manual Modification of XML Data File the Description attribute is not defined
            End Try
            If strDesc = "" Then strDesc = element.Attributes("server").Value
            Dim objRow() As Object = {strDesc, _
                                      element.Attributes("server").Value, _
                                      element.Attributes("port").Value}
            objList.Rows.Add(objRow)
            Dim itm As ToolStripItem = objServerList.Items.Add(strDesc)
            itm.ToolTipText = element.Attributes("server").Value & ":" & element.Attributes("port").Value
            If element.Attributes("server").Value & ":" & element.Attributes("port").Value = CurrentProxy Then
                itm.Font = boldFont
            End If
            ' Reset each pass so one entry's description cannot carry over to the next entry that
            ' lacks one.
            strDesc = ""
        Next
    End Sub
    ''' <summary>
    ''' Loads the file and prepends an empty Proxy element. The first Proxy it then selects is
    ''' therefore the new one, and the attributes are added to it before the file is saved.
    ''' </summary>
    Public Sub AddServer(ByVal serverDesc As String, ByVal serverName As String, ByVal serverPort As String)
        'Load Xml
        Dim elNew As XmlElement
        Dim atDesc As XmlAttribute
        Dim atServer As XmlAttribute
        Dim atPort As XmlAttribute
        Dim objXml As XmlDocument = New XmlDocument()
        objXml.Load(DataPath)
        elNew = objXml.CreateElement("Proxy")
        Dim objNodes As XmlNode = objXml.DocumentElement.SelectSingleNode("//AppSettings")
        objNodes.PrependChild(elNew)

        'add the new attributes to the Proxy element
        objNodes = objXml.SelectSingleNode("//AppSettings/Proxy")
        'Proxy Description
        atDesc = objXml.CreateAttribute("desc")
        atDesc.Value = serverDesc
        objNodes.Attributes.Append(atDesc)
        'Proxy Address
        atServer = objXml.CreateAttribute("server")
        atServer.Value = serverName
        objNodes.Attributes.Append(atServer)
        'Proxy Port
        atPort = objXml.CreateAttribute("port")
        atPort.Value = serverPort
        objNodes.Attributes.Append(atPort)

        objXml.Save(DataPath)
    End Sub
    'To change selected Server
    Private Sub objServerList_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles objServerList.ItemClicked
        ' Clicking the item that is already current, and so bold, does nothing.
        If e.ClickedItem.Font.Bold = False Then
            Dim normalFont As New Font(objServerList.Font, FontStyle.Regular)
            Dim boldFont As New Font(objServerList.Font, FontStyle.Bold)
            ' Only the first item matching the old CurrentProxy is unbolded. A disable or
            ' auto-detect label matches no tooltip, since every tooltip contains a colon.
            For Each item As ToolStripItem In objServerList.Items
                If item.ToolTipText = CurrentProxy Then
                    item.Font = normalFont
                    Exit For
                End If
            Next
            CurrentProxy = e.ClickedItem.ToolTipText
            e.ClickedItem.Font = boldFont
            AutoDetectToolStripMenuItem.Font = normalFont
            DisableProxyToolStripMenuItem.Font = normalFont
            DisableProxyToolStripMenuItem.Text = "Disable Proxy"
            ' The argument is the clicked tooltip text, "server:port", and setProxy runs with its
            ' window hidden.
            Shell("setProxy " & CurrentProxy, AppWinStyle.Hide)
        End If
    End Sub
    Private Sub objTray_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles objTray.MouseMove
        ' The system proxy is re-read on every hover, so the tray text follows changes made
        ' outside this program.
        checkCurrent()
        ' NotifyIcon.Text is limited to 63 characters. A grid entry gives at most 50 + 1 + 5 = 56.
        objTray.Text = CurrentProxy
    End Sub
    ''' <summary>
    ''' Runs only when the command is not already bold. It unbolds the current server, marks itself
    ''' bold, renames itself and stores its label in CurrentProxy. If the system then reports no
    ''' proxy, checkCurrent leaves that label in place and the tray text shows it.
    ''' </summary>
    Private Sub DisableProxyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableProxyToolStripMenuItem.Click
        Dim normalFont As New Font(DisableProxyToolStripMenuItem.Font, FontStyle.Regular)
        Dim boldFont As New Font(DisableProxyToolStripMenuItem.Font, FontStyle.Bold)
        If Not DisableProxyToolStripMenuItem.Font.Bold Then
            'Clear Last selected
            For Each item As ToolStripItem In objServerList.Items
                If item.ToolTipText = CurrentProxy Then
                    item.Font = normalFont
                    Exit For
                End If
            Next
            AutoDetectToolStripMenuItem.Font = normalFont
            DisableProxyToolStripMenuItem.Font = boldFont
            DisableProxyToolStripMenuItem.Text = "Proxy Disabled"
            CurrentProxy = "Proxy Disabled"
            Shell("setProxy none", AppWinStyle.Hide)
        End If
    End Sub
    Private Sub objTray_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles objTray.MouseDoubleClick
        Me.WindowState = FormWindowState.Normal
        Me.Show()
    End Sub
    ''' <summary>
    ''' Mirrors the disable command: it acts only when not already bold, clears the other markers,
    ''' and stores "Auto Detect" in CurrentProxy before running setProxy with the auto argument.
    ''' </summary>
    Private Sub AutoDetectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoDetectToolStripMenuItem.Click
        Dim normalFont As New Font(AutoDetectToolStripMenuItem.Font, FontStyle.Regular)
        Dim boldFont As New Font(AutoDetectToolStripMenuItem.Font, FontStyle.Bold)
        If Not AutoDetectToolStripMenuItem.Font.Bold Then
            'Clear Last selected
            For Each item As ToolStripItem In objServerList.Items
                If item.ToolTipText = CurrentProxy Then
                    item.Font = normalFont
                    Exit For
                End If
            Next
            DisableProxyToolStripMenuItem.Font = normalFont
            DisableProxyToolStripMenuItem.Text = "Disable Proxy"
            AutoDetectToolStripMenuItem.Font = boldFont
            CurrentProxy = "Auto Detect"
            Shell("setProxy auto", AppWinStyle.Hide)
        End If
    End Sub
End Class
