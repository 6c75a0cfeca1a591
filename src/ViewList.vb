Public Class ViewList
    Public Sub New(ByVal lv As ListView)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        lvPreview.Items.Clear()
        For Each lvi As ListViewItem In lv.Items
            Dim ic As New ListViewItem(lvi.Text)
            ' Each source row needs a second column; only the text is copied.
            ic.SubItems.Add(lvi.SubItems.Item(1).Text)
            lvPreview.Items.Add(ic)
        Next

    End Sub
End Class
