' Reads and changes a device's PXR mode and related flags through mainForm's SndCommand and
' RcvCommand, and adjusts grid rows that depend on that mode. GetPXRFlag, SetPXRFlag and ResetPXF
' each write &HF864 to register 40525 first and write 0 back in a Finally block, where a failed
' write-back turns the result into False. SetPXRMode saves registers 40908 and 40900, forces them
' to 1 and 0 around its write to 40530, and restores what it changed. The remaining routines keep
' the TC1, TC2 and CTRL rows of m_dataTable and DataGridView1 consistent and hide rows by address.
Option Strict Off
Option Explicit On

Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    Public Overloads Function GetPXRFlag(ByVal stNo As Integer) As Boolean

        Dim bResult As Boolean
        Dim sendData(128) As UShort

        'Old version(version< 13.x) has no PXR/non PXR mode.
        If String.Compare(Others.FirmwareVersion, "F13 ", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            ' The comparison is textual, culture-invariant and case-insensitive, so a version
            ' string that sorts before "F13 " returns False without any device traffic.
            Return False
        End If

        sendData(0) = &HF864US
        bResult = Me.SndCommand(stNo, 40525, 1, sendData)
        If bResult = False Then
            Return False
        End If

        Try
            ' &HC063 is 49251, the register SetPXRFlag writes. In a one-register 0x03 reply, byte
            ' 4 is the register's low byte, so only that byte is compared with 1.
            bResult = Me.RcvCommand(3, stNo, &HC063US, 1)
            If bResult Then
                Return (m_sendMBC.recvBufferByte(4) = 1)
            Else
                Return False
            End If

        Finally
            ' This runs even after the Return above, and assigning to the function name here
            ' replaces the pending result, so a failed exit write makes the call return False.
            sendData(0) = 0
            bResult = Me.SndCommand(stNo, 40525, 1, sendData)
            If bResult = False Then
                GetPXRFlag = False
            End If
        End Try

    End Function

    ''' <summary>
    ''' Writes 1 for PXR or 0 for non-PXR to register 49251 while in maintenance mode. The result is
    ''' True only if both that write and the exit write in Finally succeed.
    ''' </summary>
    Public Function SetPXRFlag(ByVal stNo As Integer, ByVal isPXRMode As Boolean) As Boolean

        Dim bResult As Boolean
        Dim sendData(128) As UShort

        'Enter Mintenance Mode.
        sendData(0) = &HF864US
        bResult = Me.SndCommand(stNo, 40525, 1, sendData)
        If bResult = False Then
            Return False
        End If

        Try   'Take care of the protect if bResult was throw the Exception.
            '1 is PXR, 0 is non-PXR.
            sendData(0) = If(isPXRMode, 1, 0)
            bResult = Me.SndCommand(stNo, 49251, 1, sendData)
            If bResult Then
                Return True
            Else
                Return False
            End If
        Finally
            'Leave Maintenance Mode
            sendData(0) = 0
            bResult = Me.SndCommand(stNo, 40525, 1, sendData)
            If bResult = False Then
                SetPXRFlag = False
            End If
        End Try

    End Function

    ''' <summary>
    ''' Only the low byte at reply index 4 is tested. A failed read also returns False, which
    ''' callers cannot tell apart from non-PXR.
    ''' </summary>
    Public Overloads Function GetPXRMode(ByVal stNo As Integer) As Boolean

        Dim bResult As Boolean

        bResult = Me.RcvCommand(3, stNo, 40530, 1)     '1=non-PXR, 0=PXR.
        If bResult Then
            Return (m_sendMBC.recvBufferByte(4) = 0)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Saves 40908 and 40900 before touching anything, so if either read fails the call returns
    ''' False with no register changed. It then forces them to 1 and 0 where needed and writes the
    ''' target mode to 40530. The result is True only when that last write succeeds; the restore
    ''' writes do not affect it.
    ''' </summary>
    Public Function SetPXRMode(ByVal stNo As Integer, ByVal isPXRMode As Boolean) As Boolean

        Dim bResult As Boolean
        Dim sendData(128) As UShort
        Dim readDataCachExist As UShort
        Dim readDataCtrlEnd As UShort

        readDataCachExist = &HF82FUS
        readDataCtrlEnd = &HF82FUS
        Dim bRtn As Boolean

        bResult = Me.RcvCommand(3, stNo, 40908, 1)      '03 command, 40908,save old 0: CTRL_ROW is No End
        If bResult Then
            readDataCtrlEnd = m_sendMBC.recvBufferByte(4)
        Else
            Return False
        End If
        bResult = Me.RcvCommand(3, stNo, 40900, 1)      '03 command, 40900,save old value: CACH Exist
        If bResult Then
            readDataCachExist = m_sendMBC.recvBufferByte(4)
        Else
            Return False
        End If

        ' An early Return False inside this block still runs the Finally, so registers that were
        ' already forced get their old values back.
        Try
            If readDataCtrlEnd <> 1 Then                'If not Ctrl End
                sendData(0) = 1                         '06 command, 40908,write data 1: CTRL_ROW is End
                bResult = Me.SndCommand(stNo, 40908, 1, sendData)
                If bResult = False Then
                    Return False
                End If
            End If

            If readDataCachExist <> 0 Then              'If Existed
                sendData(0) = 0                         '06 command, 40900,write data 0: CACH Not Exist
                bResult = Me.SndCommand(stNo, 40900, 1, sendData)
                If bResult = False Then
                    Return False
                End If
            End If

            'Write the target mode,to avoid the CACH being Exist and CTRL_ROW being 1,Writing the PXRFLAG error
            sendData(0) = If(isPXRMode, 0, 1)               '06 command, 40530 TargetPXRMode=0 is PXR
            bResult = Me.SndCommand(stNo, 40530, 1, sendData)
            If bResult = True Then
                bRtn = True
            End If

        Finally

            ' Only registers the Try block may have changed are written back: 40908 unless it
            ' already read 1, and 40900 unless it already read 0.
            If Not (readDataCtrlEnd = &HF82FUS) And Not (readDataCtrlEnd = 1) Then
                sendData(0) = readDataCtrlEnd               '06 command,write old CTRL_ROW End,40908
                bResult = Me.SndCommand(stNo, 40908, 1, sendData)
            End If

            If Not (readDataCachExist = &HF82FUS) And Not (readDataCachExist = 0) Then
                sendData(0) = readDataCachExist             '06 command,write old old CACH exist value 40900
                bResult = Me.SndCommand(stNo, 40900, 1, sendData)
            End If

        End Try

        Return bRtn
    End Function

    ''' <summary>
    ''' Connects, reads four words from register 30017 with function 4, and if that works stores
    ''' GetPXRMode's answer in m_PXRMode; the port is closed in Finally either way. A successful
    ''' version read returns True even when GetPXRMode fails, which leaves m_PXRMode False.
    ''' </summary>
    Private Function SetAutoPXRMode() As Boolean

        Dim bResult As Boolean
        Dim StNo As Integer

        StNo = SelectStationItem

        bResult = Connect()
        If bResult = False Then
            Return False
        End If

        Try

            Dim versionStr As String = FirmwareVersion
            bResult = Me.RcvCommand(4, StNo, 30017, 4)
            If bResult Then
                versionStr = m_sendMBC.GetrecvStringByWord(4)
            End If

            If bResult = True Then
                m_PXRMode = GetPXRMode(StNo)
                Return True
            Else
                m_PXRMode = False
                Return False
            End If

        Finally
            If SerialPort1.IsOpen Then
                SerialPort1.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Enters maintenance mode and writes &amp;H80 to register 49501. On success it calls
    ''' Sleep(6000) before returning True; a failed write returns False at once.
    ''' </summary>
    Public Function ResetPXF(ByVal stNo As Integer) As Boolean

        Dim bResult As Boolean
        Dim sendData(128) As UShort

        sendData(0) = &HF864US
        bResult = Me.SndCommand(stNo, 40525, 1, sendData)
        If bResult = False Then
            Return False
        End If

        Try   'Take care of the protect if bResult was throw the Exception.
            'Soft reset. 
            sendData(0) = &H80
            bResult = Me.SndCommand(stNo, 49501, 1, sendData)     'PXFReset
            If bResult = True Then
                Sleep(6000)
                Return True
            Else
                Return False
            End If

        Finally
            ' The exit write is only attempted while SerialPort1 is still open; if it is sent and
            ' fails, assigning to the function name turns the result into False.
            If (SerialPort1.IsOpen) Then
                sendData(0) = 0
                bResult = Me.SndCommand(stNo, 40525, 1, sendData)
                If bResult = False Then
                    ResetPXF = False
                End If
            End If
        End Try
    End Function


#Region "menu"

    Private Sub ModeOptionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemModeOption.Click
        ' Cancel and an empty entry both leave an empty string and stop here. Only an exact,
        ' case-sensitive match opens ModeOptionForm as a modal dialog, which is disposed once it
        ' closes.
        Dim strPassword As String = InputBox(GetXMLMessage("OptionInputPassword"), GetXMLMessage("OptionPasswordTitle"))
        If strPassword.Equals("") Then
            MessageOutPut(GetXMLMessage("PasswordIsEmptyOrCanceled"), MsgLvl.err_fatal)
            Return
        End If

        If strPassword.Equals("YOUR_OPTION_PASSWORD") = False Then
            MessageOutPut(GetXMLMessage("PasswordIsMismatch"), MsgLvl.err_fatal)
            Return
        Else
            Dim frmModeOption As New ModeOptionForm
            Try
                frmModeOption.ShowDialog()
                frmModeOption.Dispose()
            Catch ex As Exception
                MessageOutPut(ex.Message, MsgLvl.err_fatal)
            End Try


        End If
    End Sub

#End Region

    Private Sub setCTRLByp()
        Try

            ' When the P row's PCValue is 0, sets the CTRL row to choice 4 in both the table and
            ' the grid's combo cell, so that combo needs at least five items. DoEvents lets the
            ' grid repaint before returning.
            Dim pcVal As Integer = m_dataTable.Rows(ROW_P)("PCValue")

            If pcVal = 0 Then
                m_dataTable.Rows(ROW_CTRL)("PCValue") = 4
                Dim cbc As DataGridViewComboBoxCell = DataGridView1.Rows(ROW_CTRL).Cells("Value")
                DataGridView1.Rows(ROW_CTRL).Cells("Value").Value = cbc.Items(4)
            End If
            My.Application.DoEvents()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    'TC1 and TC2 only be set as non-float when the TC can only be set to non-float.
    Private Sub setTCByTCUS(ByVal mRow As Integer)
        Try
            ' mRow's PCValue is copied into TC1 and TC2 only while m_PXRMode is False; in PXR mode
            ' those rows are left unchanged.
            If Not m_PXRMode Then
                Dim pcVal As Integer = m_dataTable.Rows(mRow)("PCValue")
                setTC_FPAndF(pcVal)
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    Private Sub setTC_FPAndF(ByVal pVal As Integer)
        Try
            ' Both TC rows get the same FloatPoint. pVal 1 gives Formula 3 and any other value
            ' gives Formula 0, so pVal 2 yields FloatPoint 2 with Formula 0.
            m_dataTable.Rows(ROW_TC1)("FloatPoint") = pVal
            m_dataTable.Rows(ROW_TC2)("FloatPoint") = pVal
            If pVal = 1 Then
                m_dataTable.Rows(ROW_TC1)("Formula") = 3
                m_dataTable.Rows(ROW_TC2)("Formula") = 3
            Else
                m_dataTable.Rows(ROW_TC1)("Formula") = 0
                m_dataTable.Rows(ROW_TC2)("Formula") = 0
            End If

            My.Application.DoEvents()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Returns mVisible unchanged unless the row's address is in F13AddrListPXF and m_Chinese is
    ''' False, in which case the row is hidden. A row index past the end also returns mVisible.
    ''' </summary>
    Public Overloads Function DataGridRowVisible(ByVal mRow As Integer, ByVal mVisible As Boolean) As Boolean
        Dim resVisible As Boolean = mVisible

        If mRow <= m_dataTable.Rows.Count - 1 Then
            Dim mAddress As Long = m_dataTable.Rows(mRow).Item("Adress")
            ' BinarySearch finds an entry only if F13AddrListPXF is kept sorted in ascending
            ' order; the Count test skips the search when the list is empty.
            If F13AddrListPXF.Count > 0 AndAlso F13AddrListPXF.BinarySearch(mAddress) >= 0 Then
                If m_Chinese = False Then
                    resVisible = False
                End If

            End If

        End If

        Return resVisible
    End Function
End Class
