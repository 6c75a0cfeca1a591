Imports IOBoard2
Imports OBDELIA_XML_Parser.OBDELIAApplication
Imports KeithleyMeter
Imports WSMBT

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class IOBoardPanel
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chRXId As System.Windows.Forms.ColumnHeader
    Friend WithEvents miViewList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGBias As System.Windows.Forms.Button
    Friend WithEvents btnVBias As System.Windows.Forms.Button
    Friend WithEvents chk8Channel As System.Windows.Forms.CheckBox

#Region "Local Variables & Properties"
    Private myCalis As IOB_Calibration


    ''' <summary>
    ''' Fully qualified because the imported namespace has the same name as the type, and the full
    ''' form names the type itself. The field is Nothing until assigned, so every board call needs
    ''' it set first.
    ''' </summary>
    Private ioB As IOBoard2.IOBoard2
    ''' <summary>
    ''' Unsized control arrays stay Nothing until assigned. Loops over them must use the array's own
    ''' Length rather than the number of controls declared above.
    ''' </summary>
    Private m_txtVChannel() As TextBox
    Private m_txtDiagnostic() As TextBox
    Private m_cbChannelBias() As ComboBox
    ''' <summary>
    ''' An Integer that defaults to 0 until assigned.
    ''' </summary>
    Private Board As Integer
    ''' <summary>
    ''' ReadOnly, so this can only be set in a constructor or an initializer here. Any other
    ''' assignment is a compile error.
    ''' </summary>
    Private ReadOnly ThreadSafeForwardMsg As ForwardMsg

    ''' <summary>
    ''' Public and unsized, so this stays Nothing until something assigns it. Any index used must
    ''' stay below its Length, and a caller may swap in an array of a different length.
    ''' </summary>
    Public fScaleFactor() As Single
    ''' <summary>
    ''' Signed 16-bit offsets, with a range of -32768 to 32767. The array is Nothing until assigned
    ''' and, being Public, any caller can replace it as a whole, so readers should not keep an older
    ''' reference.
    ''' </summary>
    Public sOffset() As Short
    Public fScaleFactorDbg() As Single
    ''' <summary>
    ''' These debug offsets are unsigned, unlike sOffset, which is Short. A value such as 40000 fits
    ''' here but not in sOffset, and with VB's default overflow checking a CShort of it throws
    ''' OverflowException. Negative offsets cannot be stored here at all.
    ''' </summary>
    Public sOffsetDbg() As UShort
    ''' <summary>
    ''' Public Integer that defaults to 0, so any caller can change it at any time.
    ''' </summary>
    Public CalState As Integer
    ''' <summary>
    ''' Declared ReadOnly, so the outer array can only be assigned in a constructor or an
    ''' initializer here, and it stays Nothing if neither does so. ReadOnly covers only that outer
    ''' reference: the inner byte arrays and their contents can still be replaced or changed. As a
    ''' jagged array, each inner packet keeps its own length, so code must check each one
    ''' separately.
    ''' </summary>
    Private ReadOnly resendPacket()() As Byte
#End Region

#Region "Public Structures"
    ''' <summary>
    ''' Nothing until a List is created, so Add, Count or indexing before that throws
    ''' NullReferenceException.
    ''' </summary>
    Private CanList As List(Of Can_Msg)
#End Region

    ''' <summary>
    ''' Uses the same element type as CanList, so both lists hold Can_Msg items. Like CanList, it is
    ''' Nothing until created.
    ''' </summary>
    Private FDCanList As List(Of Can_Msg)
    ''' <summary>
    ''' Defaults to 0, which is not a valid position while CanList is empty. It must stay below
    ''' CanList.Count before it is used as an index, including after deletes or clears shrink the
    ''' list.
    ''' </summary>
    Private CanIndex As Integer
    ''' <summary>
    ''' The same rule as CanIndex, applied to FDCanList: a value of 0 is only valid once the list
    ''' holds at least one item.
    ''' </summary>
    Private FDCanIndex As Integer
End Class
