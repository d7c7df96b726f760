' Stand-in for Stimulsoft's StiGroupBox (Stimulsoft is not to be had here): a group box that shows its
' Text as its caption, with the DockPadding the form's designer sets.

Namespace Stimulsoft.Controls
    Public Class StiGroupBox
        Inherits GroupBox

        Public ReadOnly Property DockPadding As DockPaddingEdges

        Public Sub New()
            DockPadding = New DockPaddingEdges(Me)
        End Sub

        ''' <summary>The inner margins, kept in the group box's Padding.</summary>
        Public Class DockPaddingEdges
            Private ReadOnly owner As Control

            Public Sub New(ByVal owner As Control)
                Me.owner = owner
            End Sub

            Public Property Left As Integer
                Get
                    Return owner.Padding.Left
                End Get
                Set(ByVal value As Integer)
                    owner.Padding = New Padding(value, owner.Padding.Top, owner.Padding.Right, owner.Padding.Bottom)
                End Set
            End Property

            Public Property Top As Integer
                Get
                    Return owner.Padding.Top
                End Get
                Set(ByVal value As Integer)
                    owner.Padding = New Padding(owner.Padding.Left, value, owner.Padding.Right, owner.Padding.Bottom)
                End Set
            End Property

            Public Property Right As Integer
                Get
                    Return owner.Padding.Right
                End Get
                Set(ByVal value As Integer)
                    owner.Padding = New Padding(owner.Padding.Left, owner.Padding.Top, value, owner.Padding.Bottom)
                End Set
            End Property

            Public Property Bottom As Integer
                Get
                    Return owner.Padding.Bottom
                End Get
                Set(ByVal value As Integer)
                    owner.Padding = New Padding(owner.Padding.Left, owner.Padding.Top, owner.Padding.Right, value)
                End Set
            End Property
        End Class
    End Class
End Namespace
