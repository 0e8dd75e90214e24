' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray of the VB6 compatibility library, which
' can't be had here; compiled into SyriLix. It holds the designer's array of check boxes by index.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    Public Class CheckBoxArray
        Inherits Component
        Implements ISupportInitialize, IEnumerable

        Private ReadOnly boxes As New SortedList(Of Short, CheckBox)

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal o As CheckBox, ByVal Index As Short)
            boxes(Index) = o
        End Sub

        ''' <summary>
        ''' The boxes in index order.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return boxes.Values.GetEnumerator()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
