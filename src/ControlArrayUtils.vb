' Finds controls on a form or panel either by type or by a shared name followed by a number, so
' that numbered controls can be used like indexed control arrays. GatherAllControls walks the
' whole control tree depth-first into one flat list. The array builders then scan that list twice:
' first to find the highest numeric suffix after the name, then once per index to look up each
' numbered control. Gaps in the numbering become Nothing entries, so each found control sits at
' the position equal to its suffix. Option Compare Text makes the file's = string comparisons
' case-insensitive.
Option Compare Text

Imports System.Windows.Forms

Public Class ControlArrayUtils
    ''' <summary>
    ''' Returns every descendant whose runtime type is or derives from T, leaving out the parent
    ''' itself; each match is followed by the matches nested inside it, in depth-first order.
    ''' </summary>
    Public Shared Function GetAllControls(Of T)(ByVal parent As Control) As List(Of Control)
        Dim retList As New List(Of Control)


        If parent.HasChildren Then
            For Each ctrl As Control In parent.Controls
                If TypeOf ctrl Is T Then
                    retList.Add(ctrl)
                End If

                ' Recursion runs for every child, matching or not, so controls of type T inside
                ' containers of other types are still found.
                retList.AddRange(GetAllControls(Of T)(ctrl))
            Next
        Else
            For Each ctrl As Control In parent.Controls
                If TypeOf ctrl Is T Then
                    retList.Add(ctrl)
                End If

                retList.AddRange(GetAllControls(Of T)(ctrl))
            Next
        End If


        Return retList
    End Function

    Public Shared Function GetControlArray(ByVal frm As Form, ByVal controlName As String) As Array
        Dim idx As Int16
        Dim ctlList As New ArrayList
        Dim idxStart As Int16
        Dim ctlType As Type
        Dim idxStr As String
        Dim maxIdx As Int16 = -1
        Dim allControls As ArrayList = GatherAllControls(frm)

        For Each ctrl As Control In allControls
            ' This is a case-insensitive prefix test. For "lbl", the names lbl0, lbl2 and lblName
            ' give the suffixes "0", "2" and "Name".
            idxStart = ctrl.Name.ToLower.IndexOf(controlName.ToLower, StringComparison.Ordinal)
            If idxStart = 0 Then
                idxStr = ctrl.Name.Substring(controlName.Length)
                ' Non-numeric suffixes such as "Name" are skipped, so in that example maxIdx ends
                ' at 2 and the array gets three slots, with slot 1 left as Nothing.
                If IsInteger(idxStr) Then
                    If Val(idxStr) > maxIdx Then maxIdx = Val(idxStr)
                End If
            End If
        Next

        ctlType = Nothing


        If maxIdx > -1 Then
            For idx = 0 To maxIdx
                Dim ctl As Control = GetControlFromName(allControls, controlName, idx)
                ' The element type comes from the last control found, and ToArray throws if any
                ' other found control can't be cast to it.
                If ctl IsNot Nothing Then ctlType = ctl.GetType
                ctlList.Add(ctl)
            Next
        End If

        If ctlType IsNot Nothing Then
            Return ctlList.ToArray(ctlType)
        Else
            ' The result is Nothing, not an empty array, when no numbered control exists.
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Runs the same search as the Form overload, rooted at an IOBoardPanel.
    ''' </summary>
    Public Shared Function GetControlArray(ByVal frm As IOBoardPanel, ByVal controlName As String) As Array
        Dim idx As Int16
        Dim ctlList As New ArrayList
        Dim idxStart As Int16
        Dim ctlType As Type
        Dim idxStr As String
        Dim maxIdx As Int16 = -1
        Dim allControls As ArrayList = GatherAllControls(frm)

        For Each ctrl As Control In allControls
            idxStart = ctrl.Name.ToLower.IndexOf(controlName.ToLower, StringComparison.Ordinal)
            If idxStart = 0 Then
                idxStr = ctrl.Name.Substring(controlName.Length)
                If IsInteger(idxStr) Then
                    If Val(idxStr) > maxIdx Then maxIdx = Val(idxStr)
                End If
            End If
        Next

        ctlType = Nothing


        If maxIdx > -1 Then
            For idx = 0 To maxIdx
                Dim ctl As Control = GetControlFromName(allControls, controlName, idx)
                If ctl IsNot Nothing Then ctlType = ctl.GetType
                ctlList.Add(ctl)
            Next
        End If

        If ctlType IsNot Nothing Then
            Return ctlList.ToArray(ctlType)
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function GatherAllControls(ByVal cntrl As Control) As ArrayList
        Dim allControls As New ArrayList

        ' Form and IOBoardPanel controls are left out so that only their contents are returned.
        ' Every other control adds itself before its children.
        If TypeOf cntrl Is Form = False AndAlso TypeOf cntrl Is CalvaVan.IOBoardPanel = False Then allControls.Add(cntrl)
        If cntrl.HasChildren Then
            For Each ctrl As Control In cntrl.Controls
                Dim list As ArrayList = GatherAllControls(ctrl)
                allControls.AddRange(list)
            Next
        End If

        Return allControls
    End Function
    Public Shared Function GetMixedControlArray(ByVal frm As Form, ByVal controlName As String, Optional ByVal separator As String = "") As Control()
        Dim idx As Int16
        Dim ret As New ArrayList
        Dim idxStart As Int16
        Dim idxStr As String
        Dim maxIdx As Int16 = -1
        Dim allControls As ArrayList = GatherAllControls(frm)

        For Each ctrl As Control In allControls
            ' The separator is part of the prefix, so with separator "_" a name like btn_3 yields
            ' the suffix "3".
            idxStart = ctrl.Name.ToLower.IndexOf(controlName.ToLower + separator, StringComparison.Ordinal)
            If idxStart = 0 Then
                idxStr = ctrl.Name.Substring(controlName.Length + separator.Length)
                If IsInteger(idxStr) Then
                    If Val(idxStr) > maxIdx Then maxIdx = Val(idxStr)
                End If
            End If
        Next

        If maxIdx > -1 Then
            For idx = 0 To maxIdx
                Dim ctrl As Control = GetControlFromName(allControls, controlName & separator, idx)
                ret.Add(ctrl)
            Next
        End If


        ' Typed as Control, so mixed control types are allowed; with no matches the result is an
        ' empty array rather than Nothing.
        Return ret.ToArray(GetType(Control))
    End Function

    Private Shared Function GetControlFromName(ByVal allControls As ArrayList, ByVal controlName As String, ByVal index As Int16) As Control

        ' & turns the index into text, so the prefix "btn_" with index 3 looks for "btn_3",
        ' compared case-insensitively; the first match in list order wins.
        controlName = controlName & index

        For Each ctrl As Control In allControls
            If String.Compare(ctrl.Name, controlName, True) = 0 Then
                Return ctrl
            End If
        Next

        Return Nothing

    End Function
    Private Shared Function IsInteger(ByVal Value As String) As Boolean
        If Value = "" Then
            Return False
        Else
            ' Signs, spaces or decimal points make the suffix non-numeric.
            Return Value.All(Function(chr) Char.IsDigit(chr))
        End If
    End Function

End Class
