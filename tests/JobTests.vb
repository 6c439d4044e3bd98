''' <summary>
''' One test for each job in JOBS.md, driven through the window as a user drives it.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Declarations.rnd is replaced only after Form1 is shown, so the opening line here is not
    ''' pinned to a list index; the test instead requires exactly one entry of nonsenseMessages to
    ''' appear and checks its colour.
    ''' </summary>
    <Fact>
    Public Sub Start_ShowsWelcomeInColour()
        Using s As New Session()
            Assert.Equal("Psychic", s.Form.Text)
            Assert.StartsWith("Hello. Welcome to psychic-ologist", s.Text)
            Assert.Equal(Color.LightGreen, s.ColorOf("it may be symbolic."))
            Assert.Equal(Color.Yellow, s.ColorOf("Type 'quit' to exit."))
            ' Single fails if no opening message was written, and also if two of them were.
            Dim opening As String = nonsenseMessages.Single(Function(m) s.Text.Contains(m))
            Assert.Equal(Color.Cyan, s.ColorOf(opening))
        End Using
    End Sub

    <Fact>
    Public Sub SendLine_EchoesAndRepliesWithSendDisabledMeanwhile()
        Using s As New Session()
            s.Form.txtInput.Text = "hello"
            s.Form.btnSend.PerformClick()
            ' Send is read before WaitForReply pumps any messages, so it must already be disabled
            ' by the click itself while the reply is still pending.
            Assert.False(s.Form.btnSend.Enabled)
            s.WaitForReply()
            ' Session.Text drops carriage returns, so the echo and the reply are separated by a
            ' bare line feed.
            Assert.Equal("> hello" & vbLf & helloResponses(0), s.Text.Substring(s.Text.IndexOf("> ")).Trim())
            Dim before As String = s.Text
            ' A line of only spaces gets no echo and no reply: Say trims an empty addition to ""
            ' and the conversation is left as it was.
            Assert.Equal("", s.Say("   "))
            Assert.Equal(before, s.Text)
        End Using
    End Sub

    <Fact>
    Public Sub KeywordReplies_FollowTheirRules()
        Using s As New Session()
            ' With NextDouble fixed at 0.99 and Next returning its lowest value, each list reply
            ' is the first entry, which is why the expected replies use index 0.
            Assert.Equal(helloResponses(0), s.Say("hello"))
            Assert.Equal(howareyouResponses(0), s.Say("how are you"))
            Assert.Equal("how long have you been lost?", s.Say("i am lost"))
            Assert.Equal("what makes you think that?", s.Say("i think so"))
            Assert.Equal(ouchResponses(0), s.Say("ouch"))
            Assert.Equal("why do you think you are not sure?", s.Say("i am not sure"))
            Assert.Equal(challengeResponses(0), s.Say("that's not true"))
            ' "unhappy" gets the sadness question rather than the "how long have you been" form
            ' that "i am lost" gets.
            Assert.Equal("i'm sorry you're feeling sad. what do you think caused it?", s.Say("i am unhappy"))
        End Using
    End Sub

    <Fact>
    Public Sub NounReply_NamesTheNounThenCoolsDown()
        Using s As New Session()
            Assert.Equal("tell me more about your weather.", s.Say("the weather is nice"))
            ' A second noun reply in the same session does not name the noun, because of the
            ' cooldown.
            Assert.DoesNotContain("dog", s.Say("i love her dog"))
        End Using
        ' In a fresh session the same line does name "her dog", which shows the cooldown and not
        ' the wording kept it out above.
        Using s As New Session()
            Assert.Equal("tell me more about her dog.", s.Say("i love her dog"))
        End Using
    End Sub

    <Fact>
    Public Sub Repeat_IsPointedOutAndChangesNothing()
        Using s As New Session()
            s.Say("the weather is nice")
            ' Case and trailing punctuation are ignored when spotting a repeat.
            Assert.Equal("you already said that.", s.Say("The weather is nice!"))
            ' The weight is unchanged by the repeat, and only the first line is kept in
            ' userHistory.
            Assert.Equal(2, topicMemory("weather").Weight)
            Assert.Single(userHistory)
        End Using
    End Sub

    <Fact>
    Public Sub Name_IsGreetedAndUsedLater()
        Using s As New Session()
            Assert.EndsWith(", Sam.", s.Say("my name is Sam"))
            ' The stored name is put in front of later keyword replies as "Sam, ".
            Assert.Equal("Sam, how long have you been lost?", s.Say("i am lost"))
        End Using
    End Sub

    <Fact>
    Public Sub CauseAndFeeling_AreReflected()
        ' "because" and "since" lines are echoed with i and my swapped to you and your, even where
        ' the result is ungrammatical ("you was"); "i feel" lines get "you seem to feel".
        Dim cases As (String, String)() = {
            ("i am sad because my dog died", "you say you are sad because your dog died."),
            ("i stayed home since it rained", "you say you stayed home since it rained."),
            ("because i was tired i slept", "you say because you was tired you slept."),
            ("i feel lonely", "you seem to feel lonely.")
        }
        For Each c In cases
            Using s As New Session()
                Assert.Equal(c.Item2, s.Say(c.Item1))
            End Using
        Next
        ' Lines with no cause word and no "feel" get no "you say" reflection.
        For Each line As String In {"i was tired", "he has left"}
            Using s As New Session()
                Assert.DoesNotContain("you say", s.Say(line))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Mood_PrefacesReflectionAfterTwoEmotionalLines()
        Dim sadLines As String() = {"you seem a bit down. ", "you sound discouraged. ", "there’s a sadness in how you’re speaking. ", "you seem emotionally drained. ", "you sound like you’re feeling low. ", "you seem weighed down by this. "}
        Using s As New Session()
            ' The first emotional line gets a plain reflection; the second sets currentMood to
            ' "sadness" and adds one of the mood lines before the reflection.
            Assert.Equal("you seem to feel sad.", s.Say("i feel sad"))
            Dim reply As String = s.Say("i feel so sad today")
            Assert.Equal("sadness", currentMood)
            Assert.Contains(sadLines, Function(l) reply = l & "you seem to feel so sad today.")
        End Using
    End Sub

    <Fact>
    Public Sub EmotionReply_ComesOnceWeightReachesThree()
        Using s As New Session()
            ' "hate" alone leaves anger below three, so no anger reply is chosen yet.
            Assert.DoesNotContain(s.Say("i hate the rain"), responses("anger"))
            ' "furious" raises anger to three, and the reply now comes from responses("anger").
            Assert.Contains(s.Say("i am furious about the cat"), responses("anger"))
        End Using
    End Sub

    <Fact>
    Public Sub Contradiction_IsPointedOut()
        Using s As New Session()
            s.Say("i love my job")
            ' The topic is named bare ("about job"), with no article or possessive.
            Assert.Equal("Earlier you said something different about job. Can you help me understand that?", s.Say("i hate my job"))
        End Using
    End Sub

    <Fact>
    Public Sub TopicMemory_RecallsTheTopic()
        Using s As New Session()
            s.Say("the weather is nice")
            ' A chance of 0.2 lets the topic recall fire on a line that mentions no topic.
            Dim reply As String = s.Say("what a day", 0.2)
            Assert.StartsWith("just now ", reply)
            ' The reply is "just now ", a mention phrase, the quoted topic, then a follow-up
            ' phrase.
            Assert.Contains(MentionPhrases, Function(m) reply.StartsWith("just now " & m & " 'weather'. "))
            Assert.Contains(FollowUpPhrases, Function(f) reply.EndsWith("'. " & f))
        End Using
    End Sub

    <Fact>
    Public Sub Goal_IsKeptScoredAndRecalled()
        Using s As New Session()
            ' At 0.15 the goal is recalled on the very turn it is stated, keeping the "wanting
            ' learn piano" wording.
            Assert.Equal("You’ve mentioned wanting learn piano. How do you feel about that now?", s.Say("i want to learn piano", 0.15))
            ' At 0.99 the chance paths stay off, so this line only scores progress on the goal it
            ' names.
            s.Say("i made progress, working on it, learn piano", 0.99)
            Assert.Equal(1, longTermGoals("learn piano").ProgressScore)
        End Using
    End Sub

    <Fact>
    Public Sub DelayedCallback_RecallsAnEarlierRemark()
        Using s As New Session()
            s.Say("purple elephants dance quietly")
            ' Backdating the last callback by 30 seconds clears the 20-second wait that the
            ' delayed callback needs.
            lastCallbackTime = DateTime.Now.AddSeconds(-30)
            Assert.Equal("A moment ago you said ""purple elephants dance quietly"". Can you explain that?", s.Say("bananas wiggle loudly at dawn", 0.05))
        End Using
    End Sub

    <Fact>
    Public Sub Fallback_GivesPhraseProbeOrCorrection()
        Using s As New Session()
            ' A minimal line at 0.99 gets the first fallback phrase and adds one "Minimal
            ' response." note.
            Assert.Equal(phrases(0), s.Say("hmm"))
            Assert.Equal("Minimal response.", therapistNotes.Single().Summary)
            ' At 0.05 the fallback is the probe instead.
            Assert.Equal("please tell me more.", s.Say("purple elephants dance quietly", 0.05))
            Dim corrected As String = s.Say("bananas wiggle loudly at dawn", 0.1)
            ' At 0.1 the reply mimics a typo: the phrase's first three characters and "...", then
            ' " sorry.", then the whole phrase, with blank lines between them.
            Assert.Equal(phrases(0).Substring(0, 3) & "..." & vbLf & vbLf & " sorry." & vbLf & vbLf & phrases(0), corrected)
        End Using
    End Sub

    <Fact>
    Public Sub Quit_EndsTheSession()
        Using s As New Session()
            ' "quit" is recognised in any case, shown in red, and turns off the input box.
            Assert.Equal("session ended.", s.Say("QUIT"))
            Assert.Equal(Color.Red, s.ColorOf("session ended."))
            Assert.False(s.Form.txtInput.Enabled)
        End Using
    End Sub
End Class
