''' <summary>
''' The rules and branches that the jobs rest on, driven through the window.
''' </summary>
Public Class RuleTests

    Private Const Repeat As String = "you already said that."

    <Fact>
    Public Sub Repeat_CountsCloseEditsGreetingsAndSynonymsOnly()
        Using s As New Session()
            s.Say("i like green tea")
            ' A plural and added punctuation still count as a repeat.
            Assert.Equal(Repeat, s.Say("I like green teas!"))
            ' Changing a real word ("green" to "red") does not.
            Assert.NotEqual(Repeat, s.Say("i like red tea"))
            s.Say("hi")
            ' Different greetings count as the same line.
            Assert.Equal(Repeat, s.Say("good evening"))
            s.Say("how are you")
            ' So do phrasings that mean the same thing.
            Assert.Equal(Repeat, s.Say("are you okay"))
        End Using
    End Sub

    <Fact>
    Public Sub Topic_FadesAfterTwoTurnsWithoutMention()
        Using s As New Session()
            s.Say("the weather is nice")
            ' A topic starts at weight 2 and loses 1 on each turn that does not mention it.
            s.Say("purple elephants dance quietly")
            Assert.Equal(1, topicMemory("weather").Weight)
            s.Say("bananas wiggle loudly at dawn")
            ' At zero it is removed from topicMemory.
            Assert.False(topicMemory.ContainsKey("weather"))
        End Using
    End Sub

    <Fact>
    Public Sub Avoidance_NamesTheBestTopicWhileEmotionalElsewhere()
        Using s As New Session()
            ' Each anger reply goes into compHistory without its full stops, question marks and
            ' commas, so the turn below cannot reuse one and falls through to the avoidance reply.
            For Each line As String In responses("anger")
                compHistory.Add(line.Replace(".", "").Replace("?", "").Replace(",", ""))
            Next
            s.Say("the weather is nice")
            s.Say("i hate the rain")
            Dim reply As String = s.Say("i am furious about the cat", 0.3)
            ' Avoidance names "rain", the topic picked as best, and not "cat", the topic of the
            ' current line.
            Assert.Contains("rain", reply)
            Assert.DoesNotContain("cat", reply)
        End Using
    End Sub

    <Fact>
    Public Sub Contradiction_NeedsAnOppositeFeeling()
        Using s As New Session()
            s.Say("i love my job")
            ' Restating the same feeling or adding a neutral fact about the topic is not a
            ' contradiction.
            Assert.DoesNotContain("something different", s.Say("my job is great"))
            Assert.DoesNotContain("something different", s.Say("my job starts at nine"))
            Assert.Contains("something different about job", s.Say("i hate my job"))
        End Using
    End Sub

    <Fact>
    Public Sub GoalRecall_LeadFollowsTheProgressScore()
        Using s As New Session()
            s.Say("i want to learn piano")
            s.Say("i made progress on learn piano")
            s.Say("learn piano is getting better")
            ' Two lines with progress words make the recall open with "making progress".
            Assert.Equal("You seem to be making progress toward learn piano. How do you feel about that now?", s.Say("purple elephants dance quietly", 0.15))
        End Using
        Using s As New Session()
            s.Say("i want to learn piano")
            s.Say("i failed at learn piano")
            s.Say("i gave up on learn piano")
            ' Two lines with failure words make it open with "discouraged" instead.
            Assert.Equal("You sound discouraged about learn piano. How do you feel about that now?", s.Say("purple elephants dance quietly", 0.15))
        End Using
    End Sub

    <Fact>
    Public Sub DelayedCallback_NeedsALongRemarkAndTwentySeconds()
        Using s As New Session()
            s.Say("hmm")
            ' A one-word line is too short to be queued for a callback.
            Assert.Empty(delayedQueue)
            s.Say("purple elephants dance quietly")
            ' Without the 20-second wait the queued remark is held back, so the 0.05 turn gives
            ' the probe and the queue still holds one line.
            Assert.Equal("please tell me more.", s.Say("bananas wiggle loudly at dawn", 0.05))
            Assert.Single(delayedQueue)
        End Using
    End Sub
End Class
