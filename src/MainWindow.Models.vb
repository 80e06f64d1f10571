Partial Public Class MainWindow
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
        Public Themes As List(Of String)
        Public MaxParticipants As Integer
        Public Participants As Integer
        Public Id As Integer
        Public Temperature As String
        Public PreferredTime As TimeSpan
        Public IsCustomTemplate As Boolean
        ''' <summary>
        ''' Cost of each material per participant. Nothing until assigned.
        ''' </summary>
        Public MaterialCosts As Dictionary(Of String, Decimal)

        Public ReadOnly Property MaterialNeeds As List(Of String)
            Get
                Return Materials
            End Get
        End Property

        ''' <summary>
        ''' What one participant's materials cost; 0 while no costs are recorded.
        ''' </summary>
        Public Function CalculateBaseCost() As Decimal
            Return If(MaterialCosts Is Nothing, 0D, MaterialCosts.Values.Sum())
        End Function
    End Structure

    Public Structure Supplier
        Public SupplierID As String
        Public Name As String
        Public ContactEmail As String
        ''' <summary>
        ''' Copies share this list too, and it is Nothing until assigned.
        ''' </summary>
        Public MaterialsProvided As List(Of String)
        Public Available As Boolean
        Public QualityScore As Double
        Public Reliability As Double
        Public RiskScore As Double
        Public Sustainability As Double
        Public Account As String
        Public Rating As Double
        Public LastDelivery As Date

        Public Function SuppliedMaterialCount() As Integer
            Return MaterialsProvided.Count
        End Function

        Public ReadOnly Property MaterialInfo As List(Of String)
            Get
                Return MaterialsProvided
            End Get
        End Property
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
        Public Status As String
        ''' <summary>
        ''' This participant's feedback. Copies share the list, and it is Nothing until assigned.
        ''' </summary>
        Public Feedback As List(Of ParticipantFeedback)
        Public Workshop As String
        Public FeedbackScore As Double
        ''' <summary>
        ''' Nothing until a list is assigned, like the lists of the other structures.
        ''' </summary>
        Public Tasks As List(Of String)
        Public CreationCount As Integer
        Public FeedbackPoints As Integer
        Public FavoriteTheme As String
        Public EngagementScore As Double
        Public Experience As Integer

        Public ReadOnly Property IsPaid As Boolean
            Get
                Return PaymentStatus
            End Get
        End Property

        Public ReadOnly Property HasFeedback As Boolean
            Get
                Return Feedback IsNot Nothing AndAlso Feedback.Count > 0
            End Get
        End Property

        ' The average rating of this participant's feedback, or 0 without any.
        Public Function GetSatisfaction() As Double
            Return If(HasFeedback, Feedback.Average(Function(f) f.Rating), 0)
        End Function

        ' Registered within the last seven days.
        Public Function IsNewEntry() As Boolean
            Return RegisteredDate > Date.Now.AddDays(-7)
        End Function
    End Structure

    Friend Structure ParticipantFeedback
        Public ParticipantID As String
        Public Rating As Integer
        Public Comments As String
        Public SubmissionDate As Date
        Public Weight As Double
        Public WorkshopId As String
        Public Category As String
        Public Sentiment As Double
        Public ID As Integer
        Public Description As String
        Public Priority As Integer

        ' Polarity runs from -2 to 2 around the neutral rating 3, and ResponseTime is the days
        ' since submission.
        Public Function DecodePolarity() As (Polarity As Integer, ResponseTime As Integer)
            Return (Rating - 3, (Date.Today - SubmissionDate.Date).Days)
        End Function
    End Structure
End Class
