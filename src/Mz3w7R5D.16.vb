Partial Public Class Mz3w7R5D
    Friend Structure WorkshopTemplate
        Public TemplateName As String
        ''' <summary>
        ''' Copying this structure copies only the list reference, so all copies share one list. It
        ''' stays Nothing until a list is assigned.
        ''' </summary>
        Public Materials As List(Of String)
        Public ComplexityLevel As Integer
        Public Instructions As String
        Public EstimatedTimeMinutes As Integer
        Public Temperature As String
        Public PreferredTime As TimeSpan
    End Structure

    Public Structure Supplier
        Public SupplierID As String
        Public Name As String
        Public ContactEmail As String
        ''' <summary>
        ''' Copies share this list too, and it is Nothing until assigned.
        ''' </summary>
        Public MaterialsProvided As List(Of String)
    End Structure

    Friend Structure SessionLog
        Public SessionDate As Date
        Public Activity As String
        Public Details As String
        Public UserID As String
    End Structure

    Friend Structure Participant
        Public ID As String
        Public Name As String
        Public Email As String
        Public RegisteredDate As Date
        Public ThemePreference As String
        ''' <summary>
        ''' A default-initialized participant reads as False here.
        ''' </summary>
        Public PaymentStatus As Boolean
        Public FeedbackPoints As Integer
        Public FavoriteTheme As String
        Public EngagementScore As Double
    End Structure

    Friend Structure ParticipantFeedback
        Public ParticipantID As String
        Public Rating As Integer
        Public Comments As String
        Public SubmissionDate As Date
    End Structure
End Class
