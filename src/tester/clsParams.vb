Namespace Tester
''' <summary>
''' Holds connection settings as plain get/set properties with no validation; each value stays
''' Nothing until it is assigned directly or loaded through get_params.
''' </summary>
Public Class clsParams
    Private mConnectionstring_EDOKA As String
    Private mconnectionstring_Journale As String
    Private mEntrypPoint_IL As String

    Public Property Connectionstring_EDOKA() As String
        Get
            Return mConnectionstring_EDOKA
        End Get
        Set(ByVal value As String)
            mConnectionstring_EDOKA = value
        End Set
    End Property
    Public Property Connectionstring_Journale() As String
        Get
            Return mconnectionstring_Journale
        End Get
        Set(ByVal value As String)
            mconnectionstring_Journale = value
        End Set
    End Property

    Public Property EntryPoint_IL() As String
        Get
            Return mEntrypPoint_IL
        End Get
        Set(ByVal value As String)
            mEntrypPoint_IL = value
        End Set
    End Property

    ''' <summary>
    ''' Only the EDOKA connection string is set; Journale and EntryPoint_IL stay Nothing.
    ''' </summary>
    Public Sub get_params()
        ' Reads My.Settings only when get_params runs, so a later call overwrites any value
        ' assigned through the property in the meantime.
        Connectionstring_EDOKA = My.Settings.Connectionstring_EDOKA
    End Sub
End Class
End Namespace
