<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A Random whose NextDouble always gives one value, so a test takes or skips each chance path;
''' Next gives its lowest value, so list picks take the first line and typing waits 15 ms a character.
''' </summary>
Friend Class FixedRandom
    Inherits Random

    Private ReadOnly value As Double

    Public Sub New(value As Double)
        Me.value = value
    End Sub

    Public Overrides Function NextDouble() As Double
        Return value
    End Function

    Public Overrides Function [Next](minValue As Integer, maxValue As Integer) As Integer
        Return minValue
    End Function

    Public Overrides Function [Next](maxValue As Integer) As Integer
        Return 0
    End Function
End Class

''' <summary>
''' Starts the program's window on fresh shared state and types lines into it as a user does.
''' </summary>
Friend Class Session
    Implements IDisposable

    Public ReadOnly Form As Form1

    Public Sub New()
        userHistory.Clear()
        compHistory.Clear()
        therapistNotes.Clear()
        statementHistory.Clear()
        topicMemory.Clear()
        delayedQueue.Clear()
        longTermGoals.Clear()
        userName = ""
        history = ""
        currentMood = "neutral"
        For Each key As String In emotionWeights.Keys.ToList()
            emotionWeights(key) = 0
        Next
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Form = New Form1()
        Form.Show()
        Declarations.rnd = New FixedRandom(0.99)
    End Sub

    Public ReadOnly Property Text As String
        Get
            Return Form.rtConversation.Text.Replace(vbCr, "")
        End Get
    End Property

    ''' <summary>
    ''' The colour that the first place holding part is shown in.
    ''' </summary>
    Public Function ColorOf(part As String) As Color
        Form.rtConversation.Select(Form.rtConversation.Text.IndexOf(part), part.Length)
        Return Form.rtConversation.SelectionColor
    End Function

    ''' <summary>
    ''' Types the line, presses Send and waits until Send is enabled again; returns what came back
    ''' after the echo, trimmed.
    ''' </summary>
    Public Function Say(line As String, Optional chance As Double = -1) As String
        If chance >= 0 Then Declarations.rnd = New FixedRandom(chance)
        Dim before As Integer = Text.Length
        Form.txtInput.Text = line
        Form.btnSend.PerformClick()
        WaitForReply()
        Dim added As String = Text.Substring(before)
        Dim echo As String = "> " & line.Trim() & vbLf
        If added.StartsWith(echo) Then added = added.Substring(echo.Length)
        Return added.Trim()
    End Function

    Public Sub WaitForReply()
        Dim deadline As DateTime = DateTime.Now.AddSeconds(60)
        Do
            Application.DoEvents()
            Thread.Sleep(5)
        Loop Until Form.btnSend.Enabled OrElse DateTime.Now > deadline
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        Form.Dispose()
    End Sub
End Class
