' Plain stand-in for the DevExpress control suite: DevExpress.Utils (image collections, appearance,
' three-state booleans) and DevExpress.LookAndFeel (the skin holder), as the designers use them.
Imports System.Collections.ObjectModel

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [Default]
        [True]
        [False]
    End Enum

    ''' <summary>What a designer resource holds for an ImageCollection; the stand-in keeps no images in it.</summary>
    <Serializable>
    Public Class ImageCollectionStreamer
    End Class

    ''' <summary>Images of an ImageCollection, each with an optional key name.</summary>
    Public Class ImageCollectionImages
        Private ReadOnly _keys As New Dictionary(Of Integer, String)

        Public Sub SetKeyName(index As Integer, name As String)
            _keys(index) = name
        End Sub
    End Class

    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize

        Public Property ImageStream As ImageCollectionStreamer
        Public ReadOnly Property Images As New ImageCollectionImages

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class AppearanceOptions
        Public Property UseImage As Boolean
    End Class

    Public Class AppearanceObject
        Public Property Image As Image
        Public ReadOnly Property Options As New AppearanceOptions
    End Class

    ''' <summary>A collection that tells its owner when it changes, so the owner can redraw.</summary>
    Public Class NotifyingCollection(Of T)
        Inherits Collection(Of T)
        Private ReadOnly _changed As Action

        Friend Sub New(changed As Action)
            _changed = changed
        End Sub

        Public Sub AddRange(range As T())
            For Each element In range
                Items.Add(element)
            Next
            _changed()
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            _changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            _changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _changed()
        End Sub
    End Class

End Namespace

Namespace DevExpress.LookAndFeel

    Public Class UserLookAndFeel
        Public Property SkinName As String = "DevExpress Style"
    End Class

    Public Class DefaultLookAndFeel
        Inherits Component

        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
    End Class

End Namespace
