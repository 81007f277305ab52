''' <summary>
''' Pressures are absolute and in bar. SurfaceReference starts as NaN, so PressureVariation stays
''' NaN until ToggleReferenceReading or the setter gives the reference a value.
''' </summary>
Public Interface IDepthmeter
    Inherits ISensor

    ''' <summary>
    ''' Occurs when a new max reading has been achieved
    ''' </summary>
    ''' <remarks></remarks>
    Event NewMaxReading As EventHandler

    ''' <summary>
    ''' Occurs a new surface reference value is set
    ''' </summary>
    ''' <remarks></remarks>
    Event NewReference As EventHandler

    ''' <summary>
    ''' Absolute pressure in bar
    ''' </summary>
    ReadOnly Property Pressure As Double

    ''' <summary>
    ''' Variation from surface reference. Value will be NaN if the reference is not set
    ''' </summary>
    ReadOnly Property PressureVariation As Double

    ''' <summary>
    ''' Temperature in degrees celsuis
    ''' </summary>
    ReadOnly Property Temperature As Double

    ''' <summary>
    ''' The UTC DateTime when the reference has been set
    ''' </summary>
    ReadOnly Property SurfaceReferenceTimeStamp As Date

    ''' <summary>
    ''' The current surface reference. Default value is NaN
    ''' </summary>
    Property SurfaceReference As Double

    ''' <summary>
    ''' Toggles between setting a reference or clearing it
    ''' </summary>
    Sub ToggleReferenceReading()

End Interface
