''' <summary>
''' Requires each implementing type to expose a readable and writable string ID property.
''' </summary>
Public Interface ISavable
    Property ID As String
End Interface
