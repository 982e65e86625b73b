Option Strict On
Option Explicit On


''' <summary>
''' Possible values for what to draw.
''' </summary>
Public Enum DrawEntity

    ''' <summary>
    ''' Draws the point's <see cref="Measured.Point.Code"/> as a .dxf text.
    ''' </summary>
    Code = 0

    ''' <summary>
    ''' Draws the point's <see cref="Measured.Point.Height"/> as a .dxf text.
    ''' </summary>
    Height = 1

    ''' <summary>
    ''' Draws the point's <see cref="Measured.Point.Description"/> as a .dxf text.
    ''' </summary>
    Description = 2

    ''' <summary>
    ''' Draws the point itself as a .dxf point.
    ''' </summary>
    Point = 3

End Enum
