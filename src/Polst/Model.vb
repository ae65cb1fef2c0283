Namespace Polst.Model
    ''' <summary>
    ''' Serializable, as view state requires of anything stored in it, such as the rows RadGrid
    ''' keeps.
    ''' </summary>
    <Serializable>
    Public Class AutoArchiveParticipant
        Public Property ParticipantID As Integer
        Public Property LastName As String
        Public Property FirstName As String
        Public Property DateOfBirth As Date
        Public Property Archivable As Boolean
    End Class

    Public Class User
        Public Property UserID As Integer
    End Class
End Namespace

Namespace Polst.Enums
    Public Enum Archive
        ''' <summary>
        ''' Stored in archive_type as 1.
        ''' </summary>
        AutoMultiple = 1
    End Enum
End Namespace
