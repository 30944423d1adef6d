' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library): the item
' data and item text of list and combo boxes as VB6 kept them. An item that carries item data is a
' ListBoxItem, which shows its text.
Imports System.Windows.Forms

Namespace VB6

    ''' <summary>A list item with VB6 item data; the list shows ItemString.</summary>
    Public Class ListBoxItem
        Public ItemString As String
        Public ItemData As Integer

        Public Sub New(ItemString As String, ItemData As Integer)
            Me.ItemString = ItemString
            Me.ItemData = ItemData
        End Sub

        Public Overrides Function ToString() As String
            Return ItemString
        End Function
    End Class

    <HideModuleName()>
    Public Module Support

        Private Function Items(Control As Control) As IList
            If TypeOf Control Is ComboBox Then Return DirectCast(Control, ComboBox).Items
            Return DirectCast(Control, ListBox).Items
        End Function

        ''' <summary>The item data of an item; 0 for one that never had any.</summary>
        Public Function GetItemData(Control As Control, Index As Integer) As Integer
            Dim item As ListBoxItem = TryCast(Items(Control)(Index), ListBoxItem)
            Return If(item Is Nothing, 0, item.ItemData)
        End Function

        ''' <summary>Gives the item its data: it becomes a ListBoxItem with the same text.</summary>
        Public Sub SetItemData(Control As Control, Index As Integer, ItemData As Integer)
            Dim list As IList = Items(Control)
            Dim item As ListBoxItem = TryCast(list(Index), ListBoxItem)
            If item Is Nothing Then
                list(Index) = New ListBoxItem(list(Index).ToString(), ItemData)
            Else
                item.ItemData = ItemData
            End If
        End Sub

        Public Function GetItemString(Control As Control, Index As Integer) As String
            Return Items(Control)(Index).ToString()
        End Function

        ''' <summary>Changes an item's text, keeping its item data.</summary>
        Public Sub SetItemString(Control As Control, Index As Integer, ItemString As String)
            Dim list As IList = Items(Control)
            Dim item As ListBoxItem = TryCast(list(Index), ListBoxItem)
            list(Index) = If(item Is Nothing, CObj(ItemString), New ListBoxItem(ItemString, item.ItemData))
        End Sub
    End Module

End Namespace
