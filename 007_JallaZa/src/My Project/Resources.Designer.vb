Namespace My.Resources

    ''' <summary>
    ''' Accessors for the project's resources (My Project\Resources.resx).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("JallaZa.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The Norwegian repetitive data (Resources\Norwegian_Repetitive.xml): an XML DataSet holding
        ''' the group-adjustment table and the penalty table.
        ''' </summary>
        Friend ReadOnly Property Norwegian_Repetitive() As String
            Get
                Return ResourceManager.GetString("Norwegian_Repetitive")
            End Get
        End Property

    End Module

End Namespace
