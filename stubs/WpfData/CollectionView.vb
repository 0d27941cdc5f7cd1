' Stand-in for the two types of WPF's System.Windows.Data that the converter names, since Mono has
' no WPF. Only what the converter calls: the shared default view of a list.
Imports System.Collections

Namespace System.Windows.Data

    ''' <summary>A view over a list.</summary>
    Public Class ListCollectionView
        Public ReadOnly Property SourceCollection As IList

        Public Sub New(list As IList)
            SourceCollection = list
        End Sub
    End Class

    Public Class CollectionViewSource
        Private Shared ReadOnly DefaultViews As New Runtime.CompilerServices.ConditionalWeakTable(Of Object, ListCollectionView)

        ''' <summary>The one default view of a collection, the same for every caller.</summary>
        Public Shared Function GetDefaultView(source As Object) As Object
            Return DefaultViews.GetValue(source, Function(s) New ListCollectionView(DirectCast(s, IList)))
        End Function
    End Class
End Namespace
