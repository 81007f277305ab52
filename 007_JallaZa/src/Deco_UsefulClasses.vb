''' <summary>
''' Plain fields with no defaults set: LastGroup stays Nothing and LastSurfaceReached holds the
''' default Date until assigned.
''' </summary>
Public Class RepetitiveDiveData
    Public LastSurfaceReached As Date
    Public LastGroup As String
    Public LastBottomTime As Double
    Public LastDeltaP As Double
End Class

Public Class DiverRiskFactorData

    ''' <summary>
    ''' Indicates if Diver is above aged 50 or more.
    ''' </summary>
    Public AgeOver50 As Boolean

    ''' <summary>
    ''' Indicates if Diver has BMI over 30.
    ''' </summary>
    Public BmiOver30 As Boolean

    ''' <summary>
    ''' Indicates if Diver has not changed his daily exercise and sedentary activity level.
    ''' </summary>
    Public Sedentary As Boolean

End Class
