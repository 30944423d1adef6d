''' <summary>
''' Tracks a process's progress; assigning ProcessIndex recomputes percentageCompleted against
''' processIndexMax, while the other counters are set directly.
''' </summary>
Public Class ProgressStatus

    Public percentageCompleted As Integer = 0
    ''' <summary>
    ''' Writing this field directly skips the percentage update done by ProcessIndex.
    ''' </summary>
    Public _processIndex As Double = 0
    Public processIndexMax As Double = 100
    Public totalFolderCount As Long = 0
    Public totalFileCount As Long = 0
    Public Property ProcessIndex() As Double
        Get
            Return _processIndex
        End Get
        Set(ByVal Value As Double)
            _processIndex = Value
            Try
                If (_processIndex >= 0) AndAlso (_processIndex <= processIndexMax) AndAlso (processIndexMax > 0) Then
                    ' Example: index 50 with max 200 gives 0.25, so 25.
                    Me.percentageCompleted = Convert.ToInt32(Math.Round(_processIndex / processIndexMax, 2) * 100)
                Else
                    ' Out-of-range index or non-positive max stores the raw index, rounded by
                    ' CInt.
                    Me.percentageCompleted = CInt(_processIndex)
                End If
            Catch
                ' Overflowing conversions fall back to 0.
                Me.percentageCompleted = 0
            End Try
        End Set

    End Property
    Public innerProcessIndex As Double

    Public AveragePercentage As Integer = 0
    Public WithEvents processstatusupdater As New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)

End Class
