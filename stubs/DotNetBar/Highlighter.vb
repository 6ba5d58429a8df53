' Stands in for DevComponents DotNetBar: the Validator Highlighter, drawing a coloured frame around a control.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar.Validator

    Public Enum eHighlightColor
        None
        Orange
    End Enum

    ''' <summary>
    ''' Draws a frame in a colour around a control, on the control's parent, until the colour is
    ''' set back to None.
    ''' </summary>
    Public Class Highlighter
        Inherits Component

        Private ReadOnly m_Colors As New Dictionary(Of Control, eHighlightColor)
        Private ReadOnly m_Parents As New List(Of Control)

        Public Sub SetHighlightColor(ByVal ctl As Control, ByVal color As eHighlightColor)
            If color = eHighlightColor.None Then
                m_Colors.Remove(ctl)
            Else
                m_Colors(ctl) = color
            End If
            Dim ctlParent As Control = ctl.Parent
            If ctlParent Is Nothing Then Exit Sub
            If Not m_Parents.Contains(ctlParent) Then
                m_Parents.Add(ctlParent)
                AddHandler ctlParent.Paint, AddressOf Parent_Paint
            End If
            ctlParent.Invalidate(Rectangle.Inflate(ctl.Bounds, 4, 4))
        End Sub

        Private Sub Parent_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            For Each kv As KeyValuePair(Of Control, eHighlightColor) In m_Colors
                If kv.Key.Parent Is sender AndAlso kv.Key.Visible Then
                    Using pen As New Pen(Color.Orange, 2)
                        e.Graphics.DrawRectangle(pen, Rectangle.Inflate(kv.Key.Bounds, 2, 2))
                    End Using
                End If
            Next
        End Sub
    End Class

End Namespace
