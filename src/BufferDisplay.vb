' Shows the state of one numbered buffer on an IO board and lets the user pop or clear it. The
' state covers whether the buffer is active, its CAN ID, its message count and the message at its
' head. New builds one tab per buffer, and Display stores the board and the CAN FD flag, selects a
' tab and shows the form. Each redraw goes through ShowBuffer, which passes m_CanID to
' BufferExists; Pop and Clear then reuse that ID, so they act on the buffer last drawn. Every
' board call goes through FrmMain.M_IOBoard.
Option Compare Text

Imports System.Windows.Forms
Imports System.Drawing

Public Class BufferDisplay
#Region "Class Variables"

    ''' <summary>
    ''' Passed to BufferExists in ShowBuffer, then used as the key for the count, peek, pop and
    ''' clear calls.
    ''' </summary>
    Private m_CanID As String
    ''' <summary>
    ''' Board index set by Display and passed to every IOBoard call.
    ''' </summary>
    Private m_Board As Integer
    ''' <summary>
    ''' Chooses CAN FD buffers instead of classic ones; set by both New and Display.
    ''' </summary>
    Private m_IsCANFD As Boolean
#End Region

#Region "Constructors"
    Public Sub Display(ByVal BufferSelected As Short, ByVal Board As Integer, Optional ByVal isFDCAN As Boolean = False)
        m_Board = Board
        ' The flag is kept first, so tab changes, Pop and Clear act on the kind of buffer shown.
        m_IsCANFD = isFDCAN
        ' Tabs are zero-based and buffers one-based. If the index changes, SelectedIndexChanged
        ' already redraws; the call below redraws again.
        TCBufferSelect.SelectedIndex = BufferSelected - 1
        gbBuffer.Text = TCBufferSelect.TabPages(TCBufferSelect.SelectedIndex).Text
        ShowBuffer(BufferSelected, isFDCAN)
        Me.Show()
    End Sub

#End Region

#Region "Click Events"

    Private Sub btnDismiss_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    btnDismiss.Click
        ' Hiding keeps the instance and its tabs, so a later Display call can reuse the form.
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Rebuilds every label and both lists from the board, so no earlier peek or pop result
    ''' survives a redraw.
    ''' </summary>
    Private Sub ShowBuffer(ByVal intSlot As Int16, Optional ByVal isFDCAN As Boolean = False)

        Dim peekMsg As IOBoard2.CANmsg
        Dim lngNumber As Integer
        Dim intCount As Short

        Dim strCAN() As String
        Dim IOBoard As IOBoard2.IOBoard2 = FrmMain.M_IOBoard

        peekMsg = Nothing
        lngNumber = 0
        intCount = 0
        strCAN = Nothing


        LBPop.Items.Clear()
        LBPeek.Items.Clear()

        ' When the buffer does not exist, every label falls back to its empty text and Pop is
        ' disabled.
        If IOBoard.BufferExists(m_Board, intSlot, m_CanID, isFDCAN) Then

            lblStatus.Text = "Status: Active"

            lblCanID.Text = "Can ID:" + m_CanID

            ' intCount starts at 0, so if this call fails and leaves it unchanged, the Pop button
            ' ends up disabled.
            If IOBoard.BufferCount(m_Board, m_CanID, intCount, isFDCAN) Then

                lblCount.Text = "Count: " + CType(intCount, String)

            Else

                lblCount.Text = "Count: 0"

            End If

            If intCount > 0 Then

                If IOBoard.PeekBufferData(m_Board, m_CanID, peekMsg, isFDCAN) Then

                    lblPeek.Text = "Peeked Item: " + CType(Now, String)

                    ' Each line of the message text becomes one list item, with the status line
                    ' appended last; a three-line message gives four items.
                    strCAN = Split(peekMsg.ToString, vbNewLine)

                    For lngNumber = 0 To UBound(strCAN)

                        LBPeek.Items.Add(strCAN(lngNumber))

                    Next lngNumber

                    LBPeek.Items.Add("Status:  " + peekMsg.StatusDescription)

                Else

                    lblPeek.Text = "Peeked Item: N/A"

                End If

                ' Pop stays enabled whenever the count is positive, even if the peek itself
                ' failed.
                btnPop.Enabled = True

            Else

                btnPop.Enabled = False
                lblPeek.Text = "Peeked Item: N/A"

            End If

        Else

            lblStatus.Text = "Status: Disabled"

            lblCanID.Text = "Can ID: None"

            lblCount.Text = "Count: 0"

            lblPeek.Text = "Peeked Item: N/A"

            btnPop.Enabled = False

        End If

        lblPop.Text = "Popped Item: N\A"

        peekMsg = Nothing
        IOBoard = Nothing
    End Sub

    Private Sub TCBufferSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    TCBufferSelect.SelectedIndexChanged
        ' Converts the zero-based tab index back to a buffer number; index 0 redraws buffer 1.
        ShowBuffer(CType(TCBufferSelect.SelectedIndex + 1, Int16), m_IsCANFD)

    End Sub


    ''' <summary>
    ''' Pops the head message and shows it, then peeks the new head, working from the count read
    ''' before the pop.
    ''' </summary>
    Private Sub btnPop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    btnPop.Click

        Dim peekMsg, popMsg As IOBoard2.CANmsg
        Dim intCount As Short
        Dim intNumber As Integer

        Dim strCAN() As String
        Dim IOBoard As IOBoard2.IOBoard2 = FrmMain.M_IOBoard

        peekMsg = Nothing
        popMsg = Nothing
        intCount = 0
        intNumber = 0
        strCAN = Nothing

        LBPop.Items.Clear()
        LBPeek.Items.Clear()


        If IOBoard.BufferCount(m_Board, m_CanID, intCount, m_IsCANFD) Then

            If IOBoard.CheckBuffer4Data(m_Board, m_CanID, m_IsCANFD) Then

                ' The count is lowered locally instead of being read again, and the decrement
                ' happens even if GetBufferData then fails.
                intCount -= 1

                If IOBoard.GetBufferData(m_Board, m_CanID, popMsg, m_IsCANFD) Then

                    lblPop.Text = "Popped Item: " + CType(Now, String)

                    strCAN = Split(popMsg.ToString, vbNewLine)

                    For intNumber = 0 To UBound(strCAN)

                        LBPop.Items.Add(strCAN(intNumber))

                    Next intNumber

                    LBPop.Items.Add("Status:  " + popMsg.StatusDescription)

                Else

                    lblPop.Text = "Popped Item: N/A"

                End If

            End If

            ' Starting from a count of 3, one pop leaves 2, so the new head is peeked and Pop
            ' stays enabled; starting from 1, it drops to 0 and Pop is disabled.
            If intCount > 0 Then

                If IOBoard.PeekBufferData(m_Board, m_CanID, peekMsg, m_IsCANFD) Then

                    lblPeek.Text = "Peeked Item: " + CType(Now, String)

                    strCAN = Split(peekMsg.ToString, vbNewLine)

                    For intNumber = 0 To UBound(strCAN)

                        LBPeek.Items.Add(strCAN(intNumber))

                    Next intNumber

                    LBPeek.Items.Add("Status:  " + peekMsg.StatusDescription)

                Else

                    lblPeek.Text = "Peeked Item: N/A"

                End If

                btnPop.Enabled = True

            Else

                btnPop.Enabled = False
                lblPeek.Text = "Peeked Item: N/A"

            End If

            lblCount.Text = "Count: " + CType(intCount, String)

        Else

            ' If the count cannot be read, nothing is popped and both lists stay empty.
            lblCount.Text = "Count: 0"

            btnPop.Enabled = False

        End If

        peekMsg = Nothing
        popMsg = Nothing
        IOBoard = Nothing

    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    btnClear.Click

        Dim intCount As Int16

        Dim IOBoard As IOBoard2.IOBoard2 = FrmMain.M_IOBoard

        ' The result of BufferClear is not checked; the count is read again so the label shows
        ' what the board reports.
        IOBoard.BufferClear(m_Board, m_CanID, m_IsCANFD)

        If IOBoard.BufferCount(m_Board, m_CanID, intCount, m_IsCANFD) Then

            lblCount.Text = "Count: " + CType(intCount, String)

        Else

            lblCount.Text = "Count: 0"

        End If

        IOBoard = Nothing
        LBPop.Items.Clear()
        LBPeek.Items.Clear()
        ' Pop is disabled whatever count was reported; switching tabs redraws and enables it again
        ' if messages remain.
        btnPop.Enabled = False
        lblPeek.Text = "Peeked Item: N/A"
        lblPop.Text = "Popped Item: N\A"

    End Sub

#End Region

    ''' <summary>
    ''' Removes the designer's tabs and adds numTabs tabs, whose key and caption are both "Buffer
    ''' n"; a numTabs of 0 or less leaves none.
    ''' </summary>
    Public Sub New(ByVal numTabs As Integer, Optional ByVal isFDCAN As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        TCBufferSelect.TabPages.Clear()

        For i As Integer = 0 To numTabs - 1
            TCBufferSelect.TabPages.Add(String.Format("Buffer {0}", i + 1), String.Format("Buffer {0}", i + 1))
        Next

        ' Stored here too, so the flag is set before Display first runs.
        m_IsCANFD = isFDCAN
    End Sub

    Private Sub TCBufferSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TCBufferSelect.Click
        ' The group box caption follows tab clicks here and the buffer that Display shows.
        gbBuffer.Text = TCBufferSelect.TabPages(TCBufferSelect.SelectedIndex).Text
    End Sub
End Class
