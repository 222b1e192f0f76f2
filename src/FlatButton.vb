Imports System.ComponentModel

''' <summary>
''' A Button drawn flat, whose colours change while the mouse is over it or presses it.
''' </summary>
Public Class FlatButton
    Inherits Button

    ''' <summary>
    ''' Flat style is set first because the FlatAppearance colours read and written below take
    ''' effect only while FlatStyle is Flat.
    ''' </summary>
    Public Sub New()
        FlatStyle = FlatStyle.Flat
    End Sub

    <Category("Appearance"), Description("The back colour while the mouse is over the button.")> _
    Public Property HoverColor() As Color
        Get
            Return FlatAppearance.MouseOverBackColor
        End Get
        Set(ByVal value As Color)
            FlatAppearance.MouseOverBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as MouseDownBackColor, so it shows only while a mouse button is held on the control.
    ''' </summary>
    <Category("Appearance"), Description("The back colour while the button is pressed.")> _
    Public Property HighlightHoverColor() As Color
        Get
            Return FlatAppearance.MouseDownBackColor
        End Get
        Set(ByVal value As Color)
            FlatAppearance.MouseDownBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to FlatAppearance.BorderColor, so the border keeps this colour in every mouse state,
    ''' unlike the two back colours above.
    ''' </summary>
    <Category("Appearance"), Description("The colour of the border.")> _
    Public Property HighlightColor() As Color
        Get
            Return FlatAppearance.BorderColor
        End Get
        Set(ByVal value As Color)
            FlatAppearance.BorderColor = value
        End Set
    End Property
End Class
