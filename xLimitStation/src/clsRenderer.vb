Imports System.Drawing.Drawing2D

''' <summary>
''' Paints a menu or tool strip with the server's bar colours: gblParam.MB for the main bar
''' (bMainBar = True), gblParam.IB otherwise. Background and hover use the gradient pairs, the
''' pressed item SelClr and the text TextClr; unset colours fall back to the default look.
''' </summary>
Public Class clsRenderer
    Inherits ToolStripProfessionalRenderer

    Private ReadOnly m_bMainBar As Boolean

    Public Sub New(ByVal bMainBar As Boolean)
        m_bMainBar = bMainBar
    End Sub

    Private ReadOnly Property Bar() As LimitStructure.mdlStructureServer.BarColors
        Get
            Return If(m_bMainBar, gblParam.MB, gblParam.IB)
        End Get
    End Property

    Private Sub FillGradient(ByVal g As Graphics, ByVal rect As Rectangle, ByVal clr As LimitStructure.mdlStructureServer.ColorSetting)
        If rect.Width <= 0 OrElse rect.Height <= 0 Then Return
        Using br As New LinearGradientBrush(rect, clr.Color1, clr.Color2, clr.Shading)
            g.FillRectangle(br, rect)
        End Using
    End Sub

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
        If Bar.BkClr.TwoClrs Then
            FillGradient(e.Graphics, e.AffectedBounds, Bar.BkClr)
        Else
            MyBase.OnRenderToolStripBackground(e)
        End If
    End Sub

    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
        Dim rect As New Rectangle(Point.Empty, e.Item.Size)
        If e.Item.Pressed AndAlso Bar.SelClr._Color <> 0 Then
            Using br As New SolidBrush(Bar.SelClr.Color)
                e.Graphics.FillRectangle(br, rect)
            End Using
        ElseIf e.Item.Selected AndAlso Bar.HoverClr.TwoClrs Then
            FillGradient(e.Graphics, rect, Bar.HoverClr)
        Else
            MyBase.OnRenderMenuItemBackground(e)
        End If
    End Sub

    Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
        If Bar.TextClr._Color <> 0 Then e.TextColor = Bar.TextClr.Color
        MyBase.OnRenderItemText(e)
    End Sub
End Class
