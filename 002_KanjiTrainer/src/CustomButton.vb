Imports System.Drawing.Drawing2D

''' <summary>
''' Which corners of a CustomButton are drawn round.
''' </summary>
<Flags()> Public Enum Corners
    None = 0
    TopLeft = 1
    TopRight = 2
    BottomLeft = 4
    BottomRight = 8
    All = TopLeft Or TopRight Or BottomLeft Or BottomRight
End Enum

''' <summary>
''' A button whose corners are cut round: its Region is a rounded GraphicsPath, rebuilt whenever
''' the size, the corners or the radius change.
''' </summary>
Public Class CustomButton
    Inherits Button

    Private myRoundCorners As Corners = Corners.None
    Private myCornerRadius As Integer = 0

    Public Property RoundCorners() As Corners
        Get
            Return myRoundCorners
        End Get
        Set(ByVal Value As Corners)
            myRoundCorners = Value
            UpdateRegion()
        End Set
    End Property

    Public Property CornerRadius() As Integer
        Get
            Return myCornerRadius
        End Get
        Set(ByVal Value As Integer)
            myCornerRadius = Value
            UpdateRegion()
        End Set
    End Property

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        UpdateRegion()
    End Sub

    Private Sub UpdateRegion()
        ' The arc's box is twice the radius, kept within the button's size.
        Dim aDiameter As Integer = Math.Min(myCornerRadius * 2, Math.Min(Width, Height))
        If aDiameter <= 0 Or myRoundCorners = Corners.None Then
            Region = Nothing
            Exit Sub
        End If
        Dim aPath As New GraphicsPath
        Dim aRight As Integer = Width - aDiameter
        Dim aBottom As Integer = Height - aDiameter
        If (myRoundCorners And Corners.TopLeft) <> 0 Then aPath.AddArc(0, 0, aDiameter, aDiameter, 180, 90) Else aPath.AddLine(0, 0, 0, 0)
        If (myRoundCorners And Corners.TopRight) <> 0 Then aPath.AddArc(aRight, 0, aDiameter, aDiameter, 270, 90) Else aPath.AddLine(Width, 0, Width, 0)
        If (myRoundCorners And Corners.BottomRight) <> 0 Then aPath.AddArc(aRight, aBottom, aDiameter, aDiameter, 0, 90) Else aPath.AddLine(Width, Height, Width, Height)
        If (myRoundCorners And Corners.BottomLeft) <> 0 Then aPath.AddArc(0, aBottom, aDiameter, aDiameter, 90, 90) Else aPath.AddLine(0, Height, 0, Height)
        aPath.CloseFigure()
        Region = New Region(aPath)
    End Sub
End Class
