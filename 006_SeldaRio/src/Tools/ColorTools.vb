' Computes a weighted brightness of a color and derives colors from it: black or white for a
' background, or a color shifted to differ in brightness by a given amount. The shift adds one
' offset to all three channels. It then pushes any overflow from red into green, from green into
' blue and from blue back into red, and finally folds remaining out-of-range values by 255.
Namespace Tools
Public Class ColorTools

    ''' <summary>
    ''' Weights of 299, 587 and 114 per thousand give a value from 0 to 255; for (200, 100, 50) the
    ''' sum 124200 divided by 1000 gives 124.2.
    ''' </summary>
    Public Shared Function GetContrast(ByVal color As Color) As Single
        Return ((color.R * 299 + color.G * 587 + color.B * 114) / 1000)
    End Function

    Public Shared Function GetContrastedColor(ByVal color As Color, ByVal diffcontrast As Single) As Color
        ' Base and proposal are the same color, so their contrasts are equal and the else branch
        ' always lowers brightness by diffcontrast.
        Return GetContrastedColor(color, color, diffcontrast)
    End Function

    Public Shared Function GetContrastedColor(ByVal color As Color, ByVal proposedColor As Color, ByVal diffContrast As Single) As Color
        Dim oldContrast As Single = GetContrast(color)
        Dim proposedContrast As Single = GetContrast(proposedColor)
        Dim newContrast As Single
        Dim dc As Single
        Dim newRed As Integer = proposedColor.R
        Dim newGreen As Integer = proposedColor.G
        Dim newBlue As Integer = proposedColor.B

        ' The target lies diffContrast away from the base, toward the proposal's side: base 100,
        ' proposal 150 and diff 30 give 130, so dc is -20 for each channel.
        If oldContrast < proposedContrast Then
            newContrast = oldContrast + diffContrast
        Else
            newContrast = oldContrast - diffContrast
        End If

        dc = (newContrast - proposedContrast)

        ' dc is a Single, so each sum is rounded back to Integer on assignment.
        newRed = newRed + dc
        newGreen = newGreen + dc
        newBlue = newBlue + dc
        If (newRed - 255) > 0 Then
            Dim redOvr As Integer = newRed - 255
            newGreen = newGreen + (redOvr * 0.5084745762711864)
            newRed = 255
        ElseIf newRed < 0 Then
            Dim redUndr As Integer = Math.Abs(newRed)
            newGreen = newGreen - (redUndr * 0.5084745762711864)
            newRed = 0
        End If
        If (newGreen - 255) > 0 Then
            Dim greenOvr As Integer = newGreen - 255
            newBlue = newBlue + (greenOvr * 5.363636363636363)
            newGreen = 255
        ElseIf newGreen < 0 Then
            Dim greenUndr As Integer = Math.Abs(newGreen)
            newBlue = newBlue - (greenUndr * 5.363636363636363)
            newGreen = 0
        End If
        If (newBlue - 255) > 0 Then
            Dim BlueOvr As Integer = newBlue - 255
            ' Red was clamped already, so this spill can push it out of range again; the wrap
            ' below handles that.
            newRed = newRed + (BlueOvr * 0.3666666666666667)
            newBlue = 255
        ElseIf newBlue < 0 Then
            Dim BlueUndr As Integer = Math.Abs(newBlue)
            newRed = newRed - (BlueUndr * 0.3666666666666667)
            newBlue = 0
        End If

        If (newRed - 255) > 0 Then
            newRed = newRed - 255
        ElseIf newRed < 0 Then
            newRed = newRed + 255
        End If

        If (newGreen - 255) > 0 Then
            newGreen = newGreen - 255
        ElseIf newGreen < 0 Then
            newGreen = newGreen + 255
        End If

        If (newBlue - 255) > 0 Then
            newBlue = newBlue - 255
        ElseIf newBlue < 0 Then
            newBlue = newBlue + 255
        End If
        Return Color.FromArgb(newRed, newGreen, newBlue)
    End Function

    Public Shared Function GetBlackWhiteContrast(ByVal color As Color) As Color
        ' For (200, 100, 50), brightness 124.2 is below 131.5, so White is returned.
        If GetContrast(color) >= 131.5 Then
            Return Color.Black
        Else
            Return Color.White
        End If
    End Function
End Class
End Namespace
