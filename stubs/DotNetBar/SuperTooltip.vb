' Stands in for DevComponents DotNetBar: SuperTooltip and SuperTooltipInfo, on ToolTip.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' What a SuperTooltip shows for a control: a header (the tooltip's title), a body and a
    ''' footer.
    ''' </summary>
    Public Class SuperTooltipInfo
        Friend ReadOnly HeaderText As String
        Friend ReadOnly FooterText As String
        Friend ReadOnly BodyText As String
        Friend ReadOnly HeaderVisible As Boolean = True
        Friend ReadOnly FooterVisible As Boolean = True

        Public Sub New(ByVal headerText As String, ByVal footerText As String, ByVal bodyText As String, ByVal headerImage As Image, ByVal footerImage As Image, ByVal color As eTooltipColor)
            Me.HeaderText = headerText
            Me.FooterText = footerText
            Me.BodyText = bodyText
        End Sub

        Public Sub New(ByVal headerText As String, ByVal footerText As String, ByVal bodyText As String, ByVal headerImage As Image, ByVal footerImage As Image, ByVal color As eTooltipColor, ByVal headerVisible As Boolean, ByVal footerVisible As Boolean, ByVal customSize As Size)
            Me.New(headerText, footerText, bodyText, headerImage, footerImage, color)
            Me.HeaderVisible = headerVisible
            Me.FooterVisible = footerVisible
        End Sub
    End Class

    ''' <summary>
    ''' Shows a SuperTooltipInfo when the mouse rests on a control, through one ToolTip per
    ''' control (a ToolTip has one title for all its controls).
    ''' </summary>
    Public Class SuperTooltip
        Inherits Component

        Private ReadOnly m_Tips As New Dictionary(Of Control, ToolTip)

        Public Property DefaultTooltipSettings As SuperTooltipInfo
        Public Property LicenseKey As String

        Public Sub SetSuperTooltip(ByVal ctl As Control, ByVal info As SuperTooltipInfo)
            Dim tip As ToolTip = Nothing
            If m_Tips.TryGetValue(ctl, tip) Then
                tip.Dispose()
                m_Tips.Remove(ctl)
            End If
            If info Is Nothing Then Exit Sub
            Dim strText As String = info.BodyText
            If info.FooterVisible AndAlso Not String.IsNullOrEmpty(info.FooterText) Then strText = strText & vbCrLf & info.FooterText
            tip = New ToolTip()
            If info.HeaderVisible Then tip.ToolTipTitle = info.HeaderText
            tip.SetToolTip(ctl, strText)
            m_Tips(ctl) = tip
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                For Each tip As ToolTip In m_Tips.Values
                    tip.Dispose()
                Next
                m_Tips.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
