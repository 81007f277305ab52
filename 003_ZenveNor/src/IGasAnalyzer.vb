''' <summary>
''' Exposes up to four gas channels as fixed pairs. Read each ValueN with its matching UnitN,
''' because this contract does not fix the unit of any channel.
''' </summary>
Public Interface IGasAnalyzer
    Inherits ISensor

    ''' <summary>
    ''' The value of the 1st gas reading
    ''' </summary>
    ReadOnly Property Value1 As Double

    ''' <summary>
    ''' The name of the unit for the 1st gas
    ''' </summary>
    ReadOnly Property Unit1 As String

    ''' <summary>
    ''' The value of the 2nd gas reading
    ''' </summary>
    ReadOnly Property Value2 As Double

    ''' <summary>
    ''' The name of the unit for the 2nd gas
    ''' </summary>
    ReadOnly Property Unit2 As String

    ''' <summary>
    ''' The value of the 3rd gas reading
    ''' </summary>
    ReadOnly Property Value3 As Double

    ''' <summary>
    ''' The name of the unit for the 3rd gas
    ''' </summary>
    ReadOnly Property Unit3 As String

    ''' <summary>
    ''' The value of the 4th gas reading
    ''' </summary>
    ReadOnly Property Value4 As Double

    ''' <summary>
    ''' The name of the unit for the 4th gas
    ''' </summary>
    ReadOnly Property Unit4 As String

End Interface
