''' <summary>
''' Values shared by the tasks of this assembly.
''' </summary>
Public Class [Global]
    ''' <summary>
    ''' The task category the tasks of this assembly appear under.
    ''' </summary>
    Public Shared ReadOnly Property Category() As String
        Get
            Return "Add-in Examples"
        End Get
    End Property
End Class
