' Stand-in for the VB6 control arrays of the VB6 compatibility library
' (Microsoft.VisualBasic.Compatibility.VB6.LabelArray, ToolStripArray): components that the
' designers create and fill with SetIndex.
Imports System.Collections.Generic
Imports System.ComponentModel

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public MustInherit Class BaseControlArray(Of T)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly m_Items As New SortedDictionary(Of Short, T)

        Protected Sub New(ByVal Container As IContainer)
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

        ''' <summary>
        ''' Only stores the control here; the compatibility library also routes its events through
        ''' the array.
        ''' </summary>
        Public Sub SetIndex(ByVal o As T, ByVal Index As Short)
            m_Items(Index) = o
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LabelArray
        Inherits BaseControlArray(Of Label)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class ToolStripArray
        Inherits BaseControlArray(Of ToolStrip)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

End Namespace
