' A chat window that plays a therapist: each Send runs the user's text through a fixed cascade of
' analysers and responders, and the first responder that produces text ends the turn. The
' analysers update form-level state that the responders then read. That state covers emotion
' weights, a decaying topic memory, statement history, long-term goals, the recent input and
' output histories and a queue of earlier remarks. btnSend_Click sets the call order: repetition
' check, topic decay, emotion, goal and mood updates, then name, cause/effect, contradiction,
' emotional, avoidance, topic-recall, callback, keyword/noun, goal, probe and finally
' random-phrase replies. Replies are either appended at once in a colour or typed out character by
' character by TypeText.
Partial Class Form1

    ''' <summary>
    ''' Memory entry for one noun in topicMemory. RememberTopic adds 2 to Weight per mention.
    ''' DecayTopics takes 1 off Weight and EmotionalBias on every accepted message and drops the
    ''' entry once Weight reaches 0. RecallTopic and GetBestTopic rank entries by Weight plus
    ''' EmotionalBias.
    ''' </summary>
    Public Class TopicInfo
        Public Weight As Integer
        Public LastMentioned As DateTime
        ''' <summary>
        ''' Grows by the strongest emotion weight each time the noun is remembered, so topics raised
        ''' in emotional messages outrank ones mentioned as often in calm messages; DecayTopics
        ''' floors it at 0.
        ''' </summary>
        Public EmotionalBias As Integer ' Prown emotional association
    End Class

    ''' <summary>
    ''' One summary line built by AddTherapistNote from the current emotion, topic and goal state;
    ''' the list holding these keeps at most 50, which DumpNotes prints.
    ''' </summary>
    Public Class TherapistNote
        Public Time As DateTime
        Public Summary As String
    End Class

    ''' <summary>
    ''' One remembered statement about a topic, added by RememberStatement only when a noun was
    ''' found; GetSentiment supplies only -1, 0 or +1, and DetectContradiction looks for the same
    ''' Topic with the opposite value.
    ''' </summary>
    Public Class StatementRecord
        Public Topic As String
        Public Sentiment As Integer  'e.g. +1 for positive, -1 for negative
        Public Time As DateTime
        Public Text As String
    End Class

    ''' <summary>
    ''' A long-term goal keyed in longTermGoals by its own Description text, so stating the same
    ''' goal again refreshes LastMentioned instead of adding a second entry.
    ''' </summary>
    Public Class GoalInfo
        Public Description As String
        Public Created As DateTime
        Public LastMentioned As DateTime
        ''' <summary>
        ''' UpdateGoalProgress moves this by 1 per message; RecallGoal changes its wording only at 2
        ''' or above and at -2 or below.
        ''' </summary>
        Public ProgressScore As Integer '0 = unknown, + = progress, - = failure
    End Class

    ''' <summary>
    ''' Seeds rnd before anything draws from it and sets lastCallbackTime to the load moment, so
    ''' DelayedCallback cannot fire during the first 20 seconds.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        rnd = New Random()
        lastCallbackTime = DateTime.Now
        Dim nl As String = vbCrLf
        AppendText("Hello. Welcome to psychic-ologist by Sam Porter" & nl, Color.LightGreen)
        AppendText("This 'Artificial intelligence' will talk to you." & nl, Color.LightGreen)
        AppendText("If something doesn't directly make sense, it may be symbolic." & nl & nl, Color.LightGreen)
        AppendText("Type 'quit' to exit." & nl & nl, Color.Yellow)
        ' rnd.Next(Length) yields 0 to Length-1, so nonsenseMessages must hold at least one line
        ' or the lookup fails.
        Dim opening As String = nonsenseMessages(rnd.Next(nonsenseMessages.Length))
        AppendText(opening & nl & nl, Color.Cyan)
    End Sub

    ''' <summary>
    ''' Moves the caret to the end with an empty selection so SelectionColor applies only to the
    ''' appended text, then resets the colour so the next append does not inherit it, and scrolls to
    ''' the new text.
    ''' </summary>
    Private Sub AppendText(text As String, color As Color)
        rtConversation.SelectionStart = rtConversation.TextLength
        rtConversation.SelectionLength = 0
        rtConversation.SelectionColor = color
        rtConversation.AppendText(text)
        rtConversation.SelectionColor = rtConversation.ForeColor
        rtConversation.ScrollToCaret()
    End Sub

    Private Function ElizaResponse(input As String) As String
        Dim cleaned As String = input.ToLowerInvariant().Trim()
        ' Only ? . ! , and double quotes are stripped; apostrophes stay, which is why forms such
        ' as "don't" and "dont" are both listed below.
        cleaned = cleaned.Replace("?", "").Replace(".", "").Replace("!", "").Replace(",", "").Replace("""", "")

        ' The length test requires text after the prefix, and the feeling is echoed without
        ' pronoun reflection: "i feel lost" gives "why do you feel lost?".
        If cleaned.StartsWith("i feel ") AndAlso cleaned.Length > 7 Then Return "why do you feel " & cleaned.Substring(7) & "?"
        If cleaned.Contains("sad") OrElse cleaned.Contains("unhappy") Then Return "i'm sorry you're feeling sad. what do you think caused it?"
        If cleaned.Contains("happy") OrElse cleaned.Contains("excited") Then Return "what makes you feel happy?"
        If cleaned.Contains("angry") OrElse cleaned.Contains("mad") Then Return "what usually makes you feel angry?"
        ' Tested before the "i am " rule, which would otherwise catch negated statements as well.
        If cleaned.StartsWith("i am not ") Then Return "why do you think you are not " & cleaned.Substring(9) & "?"
        ' DeepReflect swaps pronouns in the remainder: "i am with my sister" gives "how long have
        ' you been with your sister?".
        If cleaned.StartsWith("i am ") AndAlso cleaned.Length > 5 Then Return "how long have you been " & DeepReflect(cleaned.Substring(5)) & "?"
        If cleaned.Contains("because") Then Return "is that the real reason?"
        If cleaned.StartsWith("why ") Then Return "what do you think?"
        If cleaned.StartsWith("i think ") Then Return "what makes you think that?"
        If cleaned.StartsWith("i dont know") OrElse cleaned.StartsWith("i don't know") Then Return "sometimes not knowing is important. how does that make you feel?"

        ' IndexOf finds "my " anywhere, including at the end of another word. "i miss my dog" has
        ' it at 7, so the text from 10 is "dog" and the reply is "tell me more about your dog".
        ' The "tell me more about your" marker is recorded on first use and shared with the noun
        ' reply in btnSend_Click. This rule therefore stays silent while the marker is among the
        ' last 20 recorded outputs.
        Dim myIndex As Integer = cleaned.IndexOf("my ")
        If myIndex >= 0 AndAlso myIndex + 3 < cleaned.Length Then
            If Not IsRepeatedOutput("tell me more about your") Then
                Return "tell me more about your " & DeepReflect(cleaned.Substring(myIndex + 3))
            End If
        End If

        ' Short-circuiting means the family question is recorded as output only when a family word
        ' is present; once recorded, it is not asked again while it remains in the output history.
        If (cleaned.Contains("mother") OrElse cleaned.Contains("father") OrElse cleaned.Contains("family") OrElse cleaned.Contains("dad")) AndAlso Not IsRepeatedOutput("How is your relationship with your family?") Then Return "How is your relationship with your family?"
        If cleaned.Contains("friend") Then Return "tell me more about your friends."
        If cleaned.StartsWith("you ") OrElse cleaned.Contains(" you ") Then Return "why do you think that about me?"
        If cleaned = "yes" Then Return "you seem quite sure."
        If cleaned = "no" Then Return "why not?"
        If cleaned = "maybe" Then Return "you don't sound very certain."
        ' Exact match only, so "hello there" falls through to later rules.
        If cleaned = "hello" OrElse cleaned = "hi" OrElse cleaned = "hey" Then Return helloResponses(rnd.Next(helloResponses.Length))
        If cleaned.Contains("how are you") Then Return howareyouResponses(rnd.Next(howareyouResponses.Length))
        If cleaned.StartsWith("good morning") Then Return goodmorningResponses(rnd.Next(goodmorningResponses.Length))
        If cleaned.Contains("good night") OrElse cleaned.Contains("goodnight") Then Return goodnightResponses(rnd.Next(goodnightResponses.Length))
        ' These keywords carry spaces on both sides, and cleaned is trimmed rather than padded, so
        ' they only match mid-sentence: "too tired to work" matches, but "feeling so tired" does
        ' not.
        If cleaned.Contains(" sleep ") OrElse cleaned.Contains(" tired ") OrElse cleaned.Contains(" exhausted ") OrElse cleaned.Contains(" rest ") Then Return sleepResponses(rnd.Next(sleepResponses.Length))
        If cleaned.Contains("i beg to differ") Then Return ibegtodifferResponses(rnd.Next(ibegtodifferResponses.Length))
        If cleaned.Contains("i disagree") OrElse cleaned.Contains("disagree") Then Return disagreeResponses(rnd.Next(disagreeResponses.Length))
        If cleaned.Contains("i challenge") OrElse cleaned.Contains("challenge that") OrElse cleaned.Contains("that's not true") Then Return challengeResponses(rnd.Next(challengeResponses.Length))
        If cleaned.Contains("don't blame me") OrElse cleaned.Contains("dont blame me") Then Return dontblamemeResponses(rnd.Next(dontblamemeResponses.Length))
        If cleaned.Contains("don't judge") OrElse cleaned.Contains("stop accusing") OrElse cleaned.Contains("why are you saying") OrElse cleaned.Contains("you're wrong") Then Return defensiveResponses(rnd.Next(defensiveResponses.Length))
        ' The leading space means a message that begins with "sorry" does not match this rule.
        If cleaned.Contains(" sorry") OrElse cleaned.Contains("apologize") OrElse cleaned.Contains("apologies") OrElse cleaned.Contains("forgive me") Then Return apologyResponses(rnd.Next(apologyResponses.Length))
        If cleaned.Contains("could have") Then Return couldhaveResponses(rnd.Next(couldhaveResponses.Length))
        If cleaned.Contains("didn't") OrElse cleaned.Contains("did not") Then Return didntResponses(rnd.Next(didntResponses.Length))
        If cleaned.Contains("i got upset") Then Return igotupsetResponses(rnd.Next(igotupsetResponses.Length))
        If cleaned.Contains("good for me") Then Return goodformeResponses(rnd.Next(goodformeResponses.Length))
        If cleaned.Contains("punched me") Then Return punchedmeResponses(rnd.Next(punchedmeResponses.Length))
        If cleaned.Contains("ouch") Then Return ouchResponses(rnd.Next(ouchResponses.Length))
        If cleaned.Contains("i thought") Then Return ithoughtResponses(rnd.Next(ithoughtResponses.Length))
        If cleaned.Contains("sure") Then Return sureResponses(rnd.Next(sureResponses.Length))
        If cleaned.Contains("i swear") Then Return iswearResponses(rnd.Next(iswearResponses.Length))
        If cleaned.Contains("interesting") Then Return thisisinterestingResponses(rnd.Next(thisisinterestingResponses.Length))
        If cleaned.Contains("just") AndAlso cleaned.Contains("talking") Then Return talkingResponses(rnd.Next(talkingResponses.Length))
        ' An empty result means no rule applied; the caller then relies on the noun reply or later
        ' fallbacks.
        Return ""
    End Function

    Private Function IsRepeatedInput(input As String) As Boolean
        If userHistory Is Nothing Then userHistory = New List(Of String)
        Dim normalized As String = input.ToLowerInvariant().Trim()
        normalized = normalized.Replace(".", "").Replace("!", "").Replace("?", "").Replace(",", "").Replace("""", "")
        ' Blank text is neither flagged nor stored.
        If String.IsNullOrWhiteSpace(normalized) Then Return False

        ' The lock spans both the scan and the add, so checking and recording happen as one step.
        SyncLock userHistory
            For Each previous As String In userHistory
                If previous = normalized Then Return True
                If IsGreetingEquivalent(previous) AndAlso IsGreetingEquivalent(normalized) Then Return True
                If ArePhraseSynonyms(previous, normalized) Then Return True
                ' Edit distance is never smaller than the length difference, so skipping pairs
                ' more than 2 characters apart leaves the result unchanged and avoids building the
                ' table.
                If Math.Abs(previous.Length - normalized.Length) > 2 Then Continue For
                If LevenshteinDistance(previous, normalized) <= 2 Then Return True
            Next
            ' Only new inputs are added, so a repeat neither refreshes its entry nor pushes
            ' anything out.
            userHistory.Add(normalized)
            If userHistory.Count > 20 Then userHistory.RemoveAt(0)
        End SyncLock
        Return False
    End Function

    ''' <summary>
    ''' Both tests and records. It returns True if the normalised text is already among the last 20
    ''' recorded outputs; otherwise it stores the text and returns False. A False result thus also
    ''' marks the text as used, which is why btnSend_Click calls this on marker strings purely to
    ''' record them.
    ''' </summary>
    Private Function IsRepeatedOutput(input As String) As Boolean
        Dim normalized As String = input.ToLowerInvariant().Trim()
        normalized = normalized.Replace(".", "").Replace("!", "").Replace("?", "").Replace(",", "").Replace("""", "")
        If String.IsNullOrWhiteSpace(normalized) Then Return False
        If compHistory.Contains(normalized) Then Return True
        compHistory.Add(normalized)
        If compHistory.Count > 20 Then compHistory.RemoveAt(0)
        Return False
    End Function

    ''' <summary>
    ''' Returns a (noun, verb) pair, with "" for a part that finds nothing. The verb is the last
    ''' word whose NormalizeVerb form is in commonVerbs. The noun is the first word after a word in
    ''' nounIndicators that is neither a common verb nor in noRealNouns. Failing that, it is the
    ''' first word found in nouns as typed or with trailing s removed. If "my" is an indicator, "my
    ''' dog keeps barking" yields the noun "dog".
    ''' </summary>
    Private Function ExtractNounAndVerb(input As String) As (String, String)
        Dim cleaned As String = input.ToLowerInvariant().Trim()
        cleaned = cleaned.Replace(".", "").Replace(",", "").Replace("!", "").Replace("?", "").Replace("""", "")
        Dim words As String() = cleaned.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim verbWord As String = ""
        Dim verb As String = ""
        Dim noun As String

        ' No early exit, so a later verb overwrites an earlier one.
        For Each w As String In words
            Dim baseForm As String = NormalizeVerb(w)
            If commonVerbs.Contains(baseForm) Then
                verbWord = w
                verb = baseForm
            End If
        Next

        noun = ""
        ' Stops one short so words(i + 1) stays in range; zero- or one-word inputs skip this loop.
        For i As Integer = 0 To words.Length - 2
            If nounIndicators.Contains(words(i)) Then
                ' The following word is checked against commonVerbs as typed, not in normalised
                ' form.
                If Not commonVerbs.Contains(words(i + 1)) AndAlso Not noRealNouns.Contains(words(i + 1)) Then
                    noun = words(i + 1)
                    Exit For
                End If
            End If
        Next

        If noun = "" Then
            For Each w As String In words
                ' TrimEnd removes every trailing s, so "cats" is looked up as "cat", but the
                ' stored noun is still the word as typed.
                If nouns.ContainsKey(w) OrElse nouns.ContainsKey(w.TrimEnd("s"c)) Then
                    noun = w
                    Exit For
                End If
            Next
        End If

        Return (noun, verb)
    End Function

    ''' <summary>
    ''' Registers or strengthens a topic. btnSend_Click runs DecayTopics first on each accepted
    ''' message, so a noun mentioned once sits at weight 2. It falls to 1 on the next message and is
    ''' removed on the one after unless mentioned again.
    ''' </summary>
    Private Sub RememberTopic(noun As String)
        If String.IsNullOrWhiteSpace(noun) Then Exit Sub
        Dim nowTime As DateTime = DateTime.Now
        If Not topicMemory.ContainsKey(noun) Then topicMemory(noun) = New TopicInfo With {.Weight = 0, .EmotionalBias = 0, .LastMentioned = nowTime}
        topicMemory(noun).Weight += 2
        topicMemory(noun).LastMentioned = nowTime
        ' First needs at least one entry in emotionWeights; on ties the entry enumerated first
        ' wins, as OrderByDescending keeps the order of equal keys.
        Dim strongest As KeyValuePair(Of String, Integer) = emotionWeights.OrderByDescending(Function(e) e.Value).First()
        topicMemory(noun).EmotionalBias += strongest.Value
    End Sub

    ''' <summary>
    ''' Builds a remark about the highest-ranked topic: a TimePhrase age, a random mention phrase,
    ''' the quoted topic and a random follow-up, shaped like "&lt;time&gt; &lt;mention&gt; 'dog'.
    ''' &lt;follow-up&gt;".
    ''' </summary>
    Private Function RecallTopic() As String
        If topicMemory Is Nothing OrElse topicMemory.Count = 0 Then Return ""
        ' Summing as Long keeps a large Weight plus EmotionalBias from overflowing Integer.
        Dim top As KeyValuePair(Of String, TopicInfo) = topicMemory.OrderByDescending(Function(t) CLng(t.Value.Weight) + CLng(t.Value.EmotionalBias)).First()
        Dim whenText As String = TimePhrase(top.Value.LastMentioned)
        Dim mention As String = PickRandom(MentionPhrases)
        Dim followUp As String = PickRandom(FollowUpPhrases)
        Return String.Format("{0} {1} '{2}'. {3}", whenText, mention, top.Key, followUp)
    End Function

    Private Sub AnalyzeEmotion(input As String)
        ' Padding both ends lets the space-bounded keywords match the first and last words too.
        Dim padded As String = " " & input.ToLowerInvariant() & " "
        padded = padded.Replace(".", "").Replace(",", "").Replace("!", "").Replace("?", "").Replace("""", "")

        If padded.Contains(" angry ") OrElse padded.Contains(" mad ") OrElse padded.Contains(" furious ") OrElse padded.Contains(" pissed ") OrElse padded.Contains(" annoyed ") OrElse padded.Contains(" irritated ") OrElse padded.Contains(" frustrated ") OrElse padded.Contains(" hate ") OrElse padded.Contains(" upset ") OrElse padded.Contains(" rage ") Then
            emotionWeights("anger") += 3
        End If
        If padded.Contains(" sad ") OrElse padded.Contains(" depressed ") OrElse padded.Contains(" unhappy ") OrElse padded.Contains(" miserable ") OrElse padded.Contains(" lonely ") OrElse padded.Contains(" tired ") OrElse padded.Contains(" exhausted ") OrElse padded.Contains(" hopeless ") OrElse padded.Contains(" down ") OrElse padded.Contains(" heartbroken ") Then
            emotionWeights("sadness") += 3
        End If
        If padded.Contains(" afraid ") OrElse padded.Contains(" scared ") OrElse padded.Contains(" anxious ") OrElse padded.Contains(" nervous ") OrElse padded.Contains(" worried ") OrElse padded.Contains(" panicked ") OrElse padded.Contains(" stressed ") OrElse padded.Contains(" overwhelmed ") OrElse padded.Contains(" tense ") OrElse padded.Contains(" fearful ") Then
            emotionWeights("anxiety") += 3
        End If
        If padded.Contains(" happy ") OrElse padded.Contains(" good ") OrElse padded.Contains(" great ") OrElse padded.Contains(" fine ") OrElse padded.Contains(" relaxed ") OrElse padded.Contains(" calm ") OrElse padded.Contains(" relieved ") OrElse padded.Contains(" excited ") OrElse padded.Contains(" content ") OrElse padded.Contains(" satisfied ") Then
            emotionWeights("positive") += 2
        End If

        ' Copying the keys first lets the loop write back into the dictionary while iterating.
        For Each key As String In emotionWeights.Keys.ToList()
            emotionWeights(key) = Math.Max(0, emotionWeights(key) - 1)
        Next
    End Sub

    ''' <summary>
    ''' Returns a random canned reply for the strongest emotion once its weight reaches 3; from 0,
    ''' that takes two consecutive messages in the same category, as AnalyzeEmotion nets at most +2
    ''' per message. Other keys give "".
    ''' </summary>
    Private Function EmotionalResponse() As String
        Dim strongest As KeyValuePair(Of String, Integer) = emotionWeights.OrderByDescending(Function(e) e.Value).First()
        If strongest.Value < 3 Then Return ""
        Select Case strongest.Key.ToLowerInvariant()
            Case "anger"
                Return GetRandomResponse("anger", responses)
            Case "sadness"
                Return GetRandomResponse("sadness", responses)
            Case "anxiety"
                Return GetRandomResponse("anxiety", responses)
            Case "positive"
                Return GetRandomResponse("positive", responses)
            Case Else
                Return ""
        End Select
    End Function

    Private Function GetKeywordScore(input As String) As Integer
        Dim score As Integer = 0
        Dim lowered As String = input.ToLower()
        Dim words As String() = lowered.Split({" "c, "."c, ","c, "!"c, "?"c}, StringSplitOptions.RemoveEmptyEntries)
        For Each keyword As String In keywordWeights.Keys
            If words.Contains(keyword) Then score += keywordWeights(keyword)
        Next
        Return score
    End Function

    ''' <summary>
    ''' Ages every topic once per accepted message, and a topic is forgotten as soon as its Weight
    ''' reaches 0, whatever its bias.
    ''' </summary>
    Private Sub DecayTopics()
        ' Entries are removed inside the loop, so it iterates over a copy of the keys.
        For Each key As String In topicMemory.Keys.ToList()
            Dim info As TopicInfo = topicMemory(key)
            info.Weight -= 1
            info.EmotionalBias = Math.Max(0, info.EmotionalBias - 1)
            If info.Weight <= 0 Then
                topicMemory.Remove(key)
            Else
                topicMemory(key) = info
            End If
        Next
    End Sub

    Private Sub ReflectPronouns2(text As String)
        Dim pronounPatterns As (String, String)() = {
            ("\bI am\b", "you are"),
            ("\bI've\b", "you've"),
            ("\bI have\b", "you have"),
            ("\bI'll\b", "you'll"),
            ("\bI will\b", "you will"),
            ("\bI'd\b", "you'd"),
            ("\byou're\b", "I'm"),
            ("\byou are\b", "I am"),
            ("\byou've\b", "I've"),
            ("\byou have\b", "I have"),
            ("\byou'll\b", "I'll"),
            ("\byou will\b", "I will"),
            ("\byou'd\b", "I'd"),
            ("\bme\b", "you"),
            ("\bmy\b", "your"),
            ("\byour\b", "my"),
            ("\bmine\b", "yours"),
            ("\byours\b", "mine"),
            ("\bi\b", "you"),
            ("\byou\b", "I")
        }
    End Sub

    ''' <summary>
    ''' Lowercases and splits on spaces and . , ! ? (dropping them), swaps first- and second-person
    ''' words, and rejoins with single spaces. "you hurt my pride" gives "i hurt your pride". Verbs
    ''' are left alone, so "i am" becomes "you am", which DeepReflect repairs.
    ''' </summary>
    Private Function ReflectPronouns(text As String) As String
        If String.IsNullOrWhiteSpace(text) Then Return text
        Dim swaps As (String, String)() = {
            ("i'm", "you're"),
            ("i", "you"),
            ("me", "you"),
            ("my", "your"),
            ("your", "my"),
            ("mine", "yours"),
            ("yours", "mine"),
            ("myself", "yourself")
        }
        text = text.ToLowerInvariant()
        Dim words As String() = text.Split({" "c, "."c, ","c, "!"c, "?"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim swapped(words.Length - 1) As Boolean

        For i As Integer = 0 To words.Length - 1
            ' "you" is handled apart from the table because its reflection depends on position: a
            ' leading "you" becomes "i", later ones become "me", as "they told you" gives "they
            ' told me".
            If words(i) = "you" Then
                If i = 0 Then
                    words(i) = "i"
                Else
                    words(i) = "me"
                End If
            Else
                ' Whole-word comparison keeps "my" and "myself" apart. Exit For swaps each word
                ' once, so "my" becomes "your" and is not turned back by the following "your"
                ' entry.
                For j As Integer = 0 To swaps.Length - 1
                    If Not swapped(i) AndAlso words(i) = swaps(j).Item1 Then
                        words(i) = swaps(j).Item2
                        swapped(i) = True
                        Exit For
                    End If
                Next
            End If
        Next

        Return String.Join(" ", words)
    End Function

    Private Function MultiLayerReassemble(input As String) As String
        If String.IsNullOrWhiteSpace(input) Then Return ""
        Dim lowered As String = input.ToLower()
        Dim connectors As String() = {" as a result of ", " due to ", " owing to ", " because ", " since ", " as "}

        For Each connector As String In connectors
            Dim pattern As String = connector
            ' Inside the sentence a connector needs a space on each side. Failing that, the word
            ' without its leading space is accepted only at the very start, so "because i said so"
            ' gives "you say because you said so.".
            Dim pos As Integer = lowered.IndexOf(pattern)
            If pos = -1 Then
                pattern = connector.TrimStart()
                pos = If(lowered.StartsWith(pattern), 0, -1)
            End If
            If pos > -1 Then
                ' Positions found in the lowercased copy are applied to the original input.
                Dim cause As String = DeepReflect(input.Substring(0, pos).Trim())
                Dim effect As String = DeepReflect(input.Substring(pos + pattern.Length).Trim())
                ' An empty effect ends the search with "" instead of trying the remaining
                ' connectors.
                If effect = "" Then Return ""
                If cause <> "" Then Return "you say " & cause & connector & effect & "."
                Return "you say " & pattern & effect & "."
            End If
        Next

        If lowered.StartsWith("i feel ") Then Return "you seem to feel " & DeepReflect(input.Substring("i feel ".Length)) & "."
        Return ""
    End Function

    ''' <summary>
    ''' Keeps up to 5 remarks of 10 or more characters for DelayedCallback to quote, dropping the
    ''' oldest when a sixth arrives.
    ''' </summary>
    Private Sub QueueDelayedCallback(input As String)
        If input.Length < 10 Then Exit Sub
        delayedQueue.Enqueue(input)
        If delayedQueue.Count > 5 Then delayedQueue.Dequeue()
    End Sub

    ''' <summary>
    ''' A callback needs a queued remark and at least 20 seconds since the last callback or load,
    ''' and then fires on a 10% draw per call. lastCallbackTime moves only when one fires, so once
    ''' 20 seconds have passed, every later call gets its own chance.
    ''' </summary>
    Private Function DelayedCallback() As String
        If delayedQueue.Count = 0 Then Return ""
        If (DateTime.Now - lastCallbackTime).TotalSeconds < 20 Then Return ""
        If rnd.NextDouble() < 0.1 Then
            lastCallbackTime = DateTime.Now
            ' The oldest remark is consumed, so each is quoted at most once.
            Dim earlier As String = delayedQueue.Dequeue()
            Dim templates As String() = {
                String.Format("A moment ago you said ""{0}"". Can you explain that?", earlier),
                String.Format("Earlier you mentioned ""{0}"". What did you mean by that?", earlier),
                String.Format("You said ""{0}"" not long ago. Can you tell me more?", earlier),
                String.Format("I remember you saying ""{0}"". Why is that important?", earlier),
                String.Format("You mentioned ""{0}"" earlier. Could you expand on that?", earlier),
                String.Format("Going back to something you said — ""{0}"" — can you clarify?", earlier)
            }
            Return templates(rnd.Next(templates.Length))
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Repairs the first "you am" left by reflecting "i am". "i am lost" reflects to "you am lost",
    ''' and InStr finds it at 1. Mid keeps the first 4 characters, "you ", then "are" is inserted
    ''' and the text from position 7, " lost", follows, giving "you are lost".
    ''' </summary>
    Private Function DeepReflect(text As String) As String
        Dim reflected As String = ReflectPronouns(text)
        Dim pos As Integer = InStr(1, reflected, "you am")
        If pos > 0 Then reflected = Mid(reflected, 1, pos + 3) & "are" & Mid(reflected, pos + 6)
        Return reflected
    End Function

    ''' <summary>
    ''' Same ranking as RecallTopic but returns only the key, or "" when nothing is remembered.
    ''' </summary>
    Private Function GetBestTopic() As String
        If topicMemory.Count = 0 Then Return ""
        Return topicMemory.OrderByDescending(Function(t) t.Value.Weight + t.Value.EmotionalBias).First().Key
    End Function

    ''' <summary>
    ''' Cases are tested top to bottom, so each one covers the span from the previous bound up to
    ''' its own. 3 minutes gives "a moment ago", 90 gives "earlier today" and 3000 gives "earlier
    ''' this week".
    ''' </summary>
    Private Function TimePhrase(t As DateTime) As String
        Dim minutes As Double = (DateTime.Now - t).TotalMinutes
        If minutes < 0 Then Return "in the future"
        Select Case minutes
            Case Is < 1
                Return "just now"
            Case Is < 5
                Return "a moment ago"
            Case Is < 15
                Return "a few minutes ago"
            Case Is < 30
                Return "earlier"
            Case Is < 60
                Return "less than an hour ago"
            Case Is < 120
                Return "earlier today"
            Case Is < 360
                Return "this morning/afternoon"
            Case Is < 720
                Return "earlier today"
            Case Is < 1440
                Return "earlier today"
            Case Is < 2880
                Return "yesterday"
            Case Is < 10080
                Return "earlier this week"
            Case Is < 20160
                Return "last week"
            Case Else
                Return "some time ago"
        End Select
    End Function

    ''' <summary>
    ''' Each part is added only when its condition holds. Anger at 4, topic "job" and input "ok"
    ''' give "Strong anger. Focus on job. Minimal response.". Only the random-phrase fallback in
    ''' btnSend_Click calls this.
    ''' </summary>
    Private Sub AddTherapistNote(input As String)
        Dim note As String = ""
        Dim strongest As KeyValuePair(Of String, Integer) = emotionWeights.OrderByDescending(Function(e) e.Value).First()
        If strongest.Value > 2 Then note = note & "Strong " & strongest.Key & ". "
        Dim topic As String = GetBestTopic()
        If topic <> "" Then note = note & "Focus on " & topic & ". "
        If input.Length < 5 Then note &= "Minimal response."
        If longTermGoals.Count > 0 Then
            Dim latest As GoalInfo = longTermGoals.Values.OrderByDescending(Function(x) x.LastMentioned).First()
            note &= String.Format("Long-term goal: {0}. ", latest.Description)
        End If
        ' Nothing is stored when no part applied; Trim drops the trailing space left by the parts.
        If note <> "" Then therapistNotes.Add(New TherapistNote With {.Time = DateTime.Now, .Summary = note.Trim()})
        ' Removing after adding keeps at most 50 notes, oldest first out.
        If therapistNotes.Count > 50 Then therapistNotes.RemoveAt(0)
    End Sub

    ''' <summary>
    ''' Debug.WriteLine is conditional on the DEBUG symbol, so the notes reach debugger output only
    ''' in debug builds.
    ''' </summary>
    Private Sub DumpNotes()
        For Each note As TherapistNote In therapistNotes
            Debug.WriteLine(note.Time.ToShortTimeString() & " - " & note.Summary)
        Next
    End Sub

    Private Function GetSentiment(text As String) As Integer
        If String.IsNullOrWhiteSpace(text) Then Return 0
        text = " " & text.ToLowerInvariant() & " "
        text = text.Replace(".", "").Replace(",", "").Replace("!", "").Replace("?", "").Replace("""", "")
        Dim negativeWords As String() = {" hate ", " angry ", " mad ", " upset ", " sad ", " bad ", " awful ", " terrible ", " horrible ", " annoyed ", " frustrated ", " disappointed ", " depressed ", " miserable ", " stressed ", " anxious "}
        Dim positiveWords As String() = {" like ", " love ", " happy ", " glad ", " good ", " great ", " fine ", " awesome ", " amazing ", " wonderful ", " pleased ", " satisfied ", " excited ", " relaxed ", " calm ", " hopeful "}
        Dim score As Integer = 0

        For Each word As String In negativeWords
            If text.Contains(word) Then score -= 1
        Next
        For Each word As String In positiveWords
            If text.Contains(word) Then score += 1
        Next

        If score > 0 Then Return 1
        If score < 0 Then Return -1
        Return 0
    End Function

    Private Function DetectContradiction(topic As String, sentiment As Integer) As String
        If topic = "" OrElse sentiment = 0 Then Return ""
        ' AsEnumerable selects the LINQ Reverse, which yields items backwards without touching the
        ' list, whereas List(Of T).Reverse would reorder statementHistory in place.
        For Each record As StatementRecord In statementHistory.AsEnumerable().Reverse()
            If record.Topic = topic AndAlso record.Sentiment <> 0 AndAlso record.Sentiment <> sentiment Then
                Dim templates As String() = {
                    String.Format("Earlier you said something different about {0}. Can you help me understand that?", topic),
                    String.Format("Before, you seemed to feel differently about {0}. What changed?", topic),
                    String.Format("I remember you describing {0} in another way earlier. Can you tell me more?", topic),
                    String.Format("You mentioned {0} earlier with a different feeling. How do you see it now?", topic),
                    String.Format("It sounds like your feelings about {0} might have shifted. Can you explain?", topic),
                    String.Format("Earlier you talked about {0} in a different way. What led to that change?", topic),
                    String.Format("I may be mistaken, but I remember you feeling differently about {0}. Can you clarify?", topic)
                }
                Return templates(rnd.Next(templates.Length))
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Topicless statements are dropped; only the latest 30 are kept.
    ''' </summary>
    Private Sub RememberStatement(topic As String, sentiment As Integer, text As String)
        If topic = "" Then Exit Sub
        statementHistory.Add(New StatementRecord With {.Topic = topic, .Sentiment = sentiment, .Time = DateTime.Now, .Text = text})
        If statementHistory.Count > 30 Then statementHistory.RemoveAt(0)
    End Sub

    ''' <summary>
    ''' The mood changes only when some weight reaches 4, so it persists after weights decay until
    ''' another emotion reaches 4.
    ''' </summary>
    Private Sub UpdateMood()
        Dim strongest As KeyValuePair(Of String, Integer) = emotionWeights.OrderByDescending(Function(e) e.Value).First()
        If strongest.Value >= 4 Then currentMood = strongest.Key
    End Sub

    ''' <summary>
    ''' Only anger, sadness and anxiety have lines; any other mood, positive included, gives "".
    ''' </summary>
    Private Function MoodPreface() As String
        Select Case currentMood.ToLower()
            Case "anger"
                Dim angerLines As String() = {"you still seem upset. ", "you sound pretty frustrated. ", "there's still some anger in your tone. ", "you seem irritated about this. ", "you sound tense and annoyed. "}
                Return angerLines(GetRandomIndex(angerLines.Length))
            Case "sadness"
                Dim sadLines As String() = {"you seem a bit down. ", "you sound discouraged. ", "there’s a sadness in how you’re speaking. ", "you seem emotionally drained. ", "you sound like you’re feeling low. ", "you seem weighed down by this. "}
                Return sadLines(GetRandomIndex(sadLines.Length))
            Case "anxiety"
                Dim anxiousLines As String() = {"you still sound worried. ", "you seem uneasy about this. ", "there’s a lot of tension in your words. ", "you sound anxious and uncertain. ", "you seem on edge right now. ", "you sound concerned about what might happen. "}
                Return anxiousLines(GetRandomIndex(anxiousLines.Length))
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' The Static Random is created on the first call and reused afterwards, separately from rnd.
    ''' </summary>
    Private Function GetRandomIndex(max As Integer) As Integer
        Static localRandom As New Random()
        Return localRandom.Next(max)
    End Function

    ''' <summary>
    ''' Returns a fixed line for the listed mood names and "" otherwise; the four categories
    ''' AnalyzeEmotion raises are not among the cases.
    ''' </summary>
    Private Function MoodPreface2() As String
        If String.IsNullOrEmpty(currentMood) Then Return ""
        Select Case currentMood.ToLower()
            Case "fear"
                Return "you sound a little afraid. "
            Case "stress"
                Return "you seem under a lot of pressure. "
            Case "frustration"
                Return "you sound frustrated. "
            Case "confusion"
                Return "you seem uncertain right now. "
            Case "loneliness"
                Return "you sound like you could use some company. "
            Case "happiness"
                Return "you seem to be in a good mood. "
            Case "excitement"
                Return "you sound excited. "
            Case "calm"
                Return "you seem calm and steady. "
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Fires only when the message has a topic, a topic is remembered, the two differ and some
    ''' emotion weight is at least 4. btnSend_Click calls it before RememberTopic, so the ranking
    ''' reflects earlier messages after this message's decay.
    ''' </summary>
    Private Function DetectAvoidance(currentTopic As String) As String
        If currentTopic = "" Then Return ""
        Dim bestTopic As String = GetBestTopic()
        If bestTopic = "" Then Return ""
        Dim avoidanceLines As String() = {
            "you seem to steer the conversation away from " & bestTopic & ".",
            "it feels like talking about " & bestTopic & " might be uncomfortable for you.",
            "you tend to move on quickly when we talk about " & bestTopic & ".",
            "you seem hesitant to stay on the topic of " & bestTopic & ".",
            "you keep changing the subject when " & bestTopic & " comes up.",
            "it looks like you’re shifting topics when " & bestTopic & " comes up.",
            "you don’t seem to want to stay on the subject of " & bestTopic & ".",
            "it sounds like " & bestTopic & " is a difficult subject.",
            "you might not be ready to talk about " & bestTopic & " yet.",
            "you seem to avoid talking about " & bestTopic & ".",
            "it feels like you’re deliberately steering away from " & bestTopic & ".",
            "I notice we don’t stay long on the topic of " & bestTopic & ".",
            "we seem to move away from " & bestTopic & " pretty quickly.",
            "it’s interesting how the conversation shifts when " & bestTopic & " comes up."
        }
        If currentTopic <> bestTopic AndAlso emotionWeights.Values.Max() >= 4 Then Return avoidanceLines(GetRandomIndex(avoidanceLines.Length))
        Return ""
    End Function

    ''' <summary>
    ''' Each table cell holds the fewest single-character inserts, deletes and substitutions that
    ''' turn the first i characters of s into the first j of t; "im fine" and "i'm fine" give 1.
    ''' </summary>
    Private Function LevenshteinDistance(s As String, t As String) As Integer
        Dim n As Integer = s.Length
        Dim m As Integer = t.Length
        ' VB bounds are upper indexes, so this is an (n + 1) by (m + 1) table, with row and column
        ' 0 standing for the empty prefix.
        Dim d(n, m) As Integer

        For i As Integer = 0 To n
            d(i, 0) = i
        Next
        For j As Integer = 0 To m
            d(0, j) = j
        Next

        For i As Integer = 1 To n
            For j As Integer = 1 To m
                Dim cost As Integer = If(s(i - 1) = t(j - 1), 0, 1)
                ' Takes the cheapest of a delete, an insert, or a match or substitution, where a
                ' match costs 0.
                d(i, j) = Math.Min(Math.Min(d(i - 1, j) + 1, d(i, j - 1) + 1), d(i - 1, j - 1) + cost)
            Next
        Next

        Return d(n, m)
    End Function

    ''' <summary>
    ''' Apostrophes survive normalisation, so both "what's up" and "whats up" are listed.
    ''' </summary>
    Private Function IsGreetingEquivalent(text As String) As Boolean
        Dim greetings As String() = {"hi", "hello", "hey", "hiya", "howdy", "greetings", "hey there", "hello there", "hi there", "good morning", "good afternoon", "good evening", "yo", "sup", "what's up", "whats up", "salutations", "welcome"}
        Return greetings.Contains(text)
    End Function

    ''' <summary>
    ''' True only when a single group contains both phrases exactly as normalised.
    ''' </summary>
    Private Function ArePhraseSynonyms(a As String, b As String) As Boolean
        For Each group As String() In phraseSynonymGroups
            If group.Contains(a) AndAlso group.Contains(b) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Checks irregularVerbs first, then strips at most one suffix, leaving short words alone:
    ''' "walking" gives "walk", "played" gives "play" and "runs" gives "run", while "sing" and "bed"
    ''' stay unchanged.
    ''' </summary>
    Private Function NormalizeVerb(word As String) As String
        If irregularVerbs.ContainsKey(word) Then Return irregularVerbs(word)
        If word.EndsWith("ing") AndAlso word.Length > 4 Then Return word.Substring(0, word.Length - 3)
        If word.EndsWith("ed") AndAlso word.Length > 3 Then Return word.Substring(0, word.Length - 2)
        If word.EndsWith("s") AndAlso word.Length > 3 Then Return word.Substring(0, word.Length - 1)
        Return word
    End Function

    Private Function PickRandom(phrases As String()) As String
        Return phrases(rng.Next(phrases.Length))
    End Function

    ''' <summary>
    ''' Returns "" at each missing step, so EmotionalResponse can treat that as nothing to say.
    ''' </summary>
    Private Function GetRandomResponse(emotion As String, responses As Dictionary(Of String, List(Of String))) As String
        If responses Is Nothing OrElse responses.Count = 0 Then Return ""
        If Not responses.ContainsKey(emotion) Then Return ""
        Dim options As List(Of String) = responses(emotion)
        If options Is Nothing OrElse options.Count = 0 Then Return ""
        Dim index As Integer = rng.Next(options.Count)
        Return options(index)
    End Function

    ''' <summary>
    ''' Matches the prefix in any case but cuts the name from the original input at 11, the prefix
    ''' length, so its capitals survive; trailing . ! ? are removed. "My name is Alex!" stores
    ''' "Alex" and can reply "Likewise!, Alex.".
    ''' </summary>
    Private Function HandleNameInput(userInput As String) As String
        Dim lowered As String = userInput.ToLower()
        If lowered.StartsWith("my name is ") Then
            userName = userInput.Substring(11).Trim()
            userName = userName.TrimEnd("."c, "!"c, "?"c)
            Dim greetings As String() = {"Nice to meet you too!", "Likewise!", "Pleasure to meet you.", "The pleasure is mine.", "Great to meet you!", "Happy to meet you.", "Same here!", "Nice meeting you as well.", "Glad to meet you!", "Good to meet you!"}
            Return String.Format("{0}, {1}.", greetings(rng.Next(greetings.Length)), userName)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' rnd.Next(5) returns 0 to 4, so the name prefix appears on about one call in five; without a
    ''' stored name the reply is unchanged.
    ''' </summary>
    Private Function MaybeUseName(baseResponse As String) As String
        If String.IsNullOrEmpty(userName) Then Return baseResponse
        If rnd.Next(5) = 0 Then Return String.Format("{0}{1}", NamePrefix(), baseResponse)
        Return baseResponse
    End Function

    Private Function NamePrefix() As String
        If String.IsNullOrEmpty(userName) Then Return ""
        Dim prefixes As String() = {
            String.Format("{0}, ", userName),
            String.Format("I hear you, {0}. ", userName),
            String.Format("It sounds like, {0}, ", userName),
            String.Format("You know, {0}, ", userName),
            String.Format("Alright, {0}, ", userName),
            String.Format("Well, {0}, ", userName),
            String.Format("Honestly, {0}, ", userName),
            String.Format("From what I can tell, {0}, ", userName),
            String.Format("If I’m understanding you right, {0}, ", userName),
            String.Format("Let me think, {0}, ", userName),
            String.Format("I get what you mean, {0}. ", userName),
            String.Format("So, {0}, ", userName),
            String.Format("Okay then, {0}, ", userName),
            String.Format("That said, {0}, ", userName)
        }
        Return prefixes(rnd.Next(prefixes.Length))
    End Function

    Private Function DetectLongTermGoal(input As String) As String
        Dim cleaned As String = input.ToLowerInvariant().Trim()
        cleaned = cleaned.Replace(".", "").Replace(",", "").Replace("!", "").Replace("?", "")
        Dim goalStarts As String() = {"i want to ", "i want ", "i am trying to ", "i'm trying to ", "i am trying ", "i'm trying ", "my goal is to ", "my goal is ", "i hope to ", "i plan to ", "i need to "}
        For Each start As String In goalStarts
            If cleaned.StartsWith(start) AndAlso cleaned.Length > start.Length + 3 Then Return cleaned.Substring(start.Length).Trim()
        Next
        Return ""
    End Function

    ''' <summary>
    ''' A new goal starts with progress 0; a known one only has LastMentioned refreshed.
    ''' </summary>
    Private Sub RememberGoal(goalText As String)
        If String.IsNullOrWhiteSpace(goalText) Then Exit Sub
        Dim nowTime As DateTime = DateTime.Now
        If Not longTermGoals.ContainsKey(goalText) Then
            longTermGoals(goalText) = New GoalInfo With {.Description = goalText, .Created = nowTime, .LastMentioned = nowTime, .ProgressScore = 0}
        Else
            longTermGoals(goalText).LastMentioned = nowTime
        End If
    End Sub

    ''' <summary>
    ''' Each goal whose description appears in the message gains 1 for a progress phrase, or else
    ''' loses 1 for a setback phrase, and its LastMentioned is refreshed either way. Progress
    ''' phrases are checked first, so a message with both "started" and "stuck" counts as progress.
    ''' </summary>
    Private Sub UpdateGoalProgress(input As String)
        Dim lowered As String = input.ToLowerInvariant()
        ' Only fields of the stored GoalInfo objects change, not the dictionary's entries, so
        ' looping over Values directly works.
        For Each goal As GoalInfo In longTermGoals.Values
            If lowered.Contains(goal.Description) Then
                If lowered.Contains("made progress") OrElse lowered.Contains("getting better") OrElse lowered.Contains("improving") OrElse lowered.Contains("working on it") OrElse lowered.Contains("started") Then
                    goal.ProgressScore += 1
                ElseIf lowered.Contains("failed") OrElse lowered.Contains("gave up") OrElse lowered.Contains("can't") OrElse lowered.Contains("stuck") OrElse lowered.Contains("not working") Then
                    goal.ProgressScore -= 1
                End If
                goal.LastMentioned = DateTime.Now
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the most recently mentioned goal. A score of -2 gives "You sound discouraged about quit
    ''' smoking. How do you feel about that now?".
    ''' </summary>
    Private Function RecallGoal() As String
        If longTermGoals.Count = 0 Then Return ""
        Dim latest As GoalInfo = longTermGoals.OrderByDescending(Function(g) g.Value.LastMentioned).First().Value
        Dim lead As String
        Select Case latest.ProgressScore
            Case Is >= 2
                lead = "You seem to be making progress toward"
            Case Is <= -2
                lead = "You sound discouraged about"
            Case Else
                lead = "You’ve mentioned wanting"
        End Select
        Return String.Format("{0} {1}. How do you feel about that now?", lead, latest.Description)
    End Function

    ''' <summary>
    ''' Each Await frees the UI thread while waiting, and the continuation returns to it, so the
    ''' window stays responsive while rtConversation is updated. rnd.Next(15, 45) excludes 45,
    ''' giving 15 to 44 ms per character plus occasional 300 ms stalls. A 60-character reply takes
    ''' roughly 1.8 seconds plus about 1.2 stalls, near 2.1 seconds in all.
    ''' </summary>
    Private Async Function TypeText(text As String, color As Color) As Task
        rtConversation.SelectionStart = rtConversation.TextLength
        rtConversation.SelectionColor = color

        ' Stream text char by char
        For Each c As Char In text
            rtConversation.AppendText(c)

            ' Random delay between each character
            Await Task.Delay(rnd.Next(15, 45)) ' 15–45ms per char

            ' Occasionally pause like a human hesitating or retyping
            If rnd.NextDouble() < 0.02 Then
                Await Task.Delay(300) ' 300ms random stall
            End If
        Next

        ' Final newline to keep formatting clean
        rtConversation.AppendText(vbCrLf & vbCrLf)
        rtConversation.SelectionColor = rtConversation.ForeColor
        rtConversation.ScrollToCaret()
    End Function

    ''' <summary>
    ''' A false start shows the first 3 to 7 characters plus "..." and then a correction word, and
    ''' each appears on its own lines because every TypeText call ends with two line breaks. "what
    ''' makes you happy" may show "what ..." and then " oops.". The caller then types the unchanged
    ''' text.
    ''' </summary>
    Private Async Function ApplyCorrection(text As String) As Task(Of String)
        If rnd.NextDouble() > 0.1 Then Return text ' 10% chance to "mess up"

        ' Keeps the random range valid: length 6 gives an upper bound of 5, so a cut of 3 or 4,
        ' and below length 4 the upper bound would fall under 3.
        If text.Length < 6 Then Return text

        ' Simulate hesitation and backtrack
        Dim cutPoint As Integer = rnd.Next(3, Math.Min(8, text.Length - 1))
        Dim earlyGuess As String = text.Substring(0, cutPoint)

        Await TypeText(earlyGuess & "...", Color.Gray)
        Await Task.Delay(400)

        ' Add a correction
        Dim corrections As String() = {" sorry.", " oops.", " wait.", " my bad.", " scratch that.", " I mean.", " hold on.", " actually."}
        Dim correction As String = corrections(rnd.Next(corrections.Length))

        Await TypeText(correction, Color.Gray)
        Return text ' Now the actual full message will come after this
    End Function


    ''' <summary>
    ''' Disabling the button at once stops a second click from starting another pass while a reply
    ''' is still being typed, and every exit path re-enables it.
    ''' </summary>
    Private Async Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        If txtInput.Text.Trim = "" Then Exit Sub
        btnSend.Enabled = False
        Dim userInput As String = txtInput.Text.Trim()
        txtInput.Clear()
        AppendText("> " & userInput & vbCrLf, Color.LightGray) ' echo user input for multiple uses.
        'explicit exit clauses first
        If userInput.ToLower() = "quit" Then
            AppendText("session ended." & vbCrLf, Color.Red)
            btnSend.Enabled = False
            txtInput.Enabled = False
            btnSend.Enabled = True
            Exit Sub
        End If

        'if we've repeated an earlier statement, remind the user
        If IsRepeatedInput(userInput) Then
            AppendText("you already said that." & vbCrLf & vbCrLf, Color.Orange)
            btnSend.Enabled = True
            Exit Sub
        End If

        'Housekeeping. Decay old topics.
        DecayTopics()

        'analysis
        AnalyzeEmotion(userInput)

        ' The goal is stored before UpdateGoalProgress runs, so the same message can also score
        ' progress on it.
        Dim goal = DetectLongTermGoal(userInput)
        If goal <> "" Then
            RememberGoal(goal)
        End If

        UpdateGoalProgress(userInput)

        'update mood from emotional weights (internal awareness)
        UpdateMood()

        'Moodpreface for personalized start.
        Dim moodStarter As String = MoodPreface()

        'Respond to name.
        Dim promptOfName = HandleNameInput(userInput)
        ' The name reply exits before any statement, topic or note is recorded for this message.
        If promptOfName <> "" Then
            Await TypeText(promptOfName, Color.LightSkyBlue)
            btnSend.Enabled = True
            Exit Sub
        End If
        'try a multi-layer interpretation (conditionals like "because", "since")
        Dim reassembled As String = MultiLayerReassemble(userInput)
        ' Once rephrased, nothing later runs, so no noun, sentiment or statement is recorded for
        ' such messages.
        If reassembled <> "" Then
            ' Add mood phrasing if no overwhelming feeling
            If moodStarter <> "" AndAlso reassembled <> "" Then
                reassembled = moodStarter & reassembled
            End If

            Await TypeText(reassembled, Color.LightSkyBlue)
            btnSend.Enabled = True
            Exit Sub
        End If

        'extract a noun and determine sentiment
        Dim nounAndVerb = ExtractNounAndVerb(userInput)
        Dim sentiment = GetSentiment(userInput)

        'Contradiction before response
        Dim contradictionMsg = DetectContradiction(nounAndVerb.Item1, sentiment)
        If contradictionMsg <> "" Then
            ' A contradiction already among the last 20 outputs is skipped, and control jumps to
            ' the normal path, which stores the statement there.
            If IsRepeatedOutput(contradictionMsg) Then GoTo ContinueEarly
            If moodStarter <> "" AndAlso contradictionMsg <> "" Then
                contradictionMsg = moodStarter & contradictionMsg
            End If
            Await TypeText(contradictionMsg, Color.LightSalmon)
            ' This path exits before the RememberStatement below, so each message is stored
            ' exactly once on either path.
            RememberStatement(nounAndVerb.Item1, sentiment, userInput)
            btnSend.Enabled = True
            Exit Sub
        End If
ContinueEarly:

        'record statement regardless of contradiction.
        RememberStatement(nounAndVerb.Item1, sentiment, userInput)
        ' Appended at once rather than typed, and skipped if already among recent outputs.
        Dim str_response = EmotionalResponse()
        If str_response <> "" AndAlso Not IsRepeatedOutput(str_response) Then
            AppendText(str_response & vbCrLf & vbCrLf, Color.LightCoral)
            btnSend.Enabled = True
            Exit Sub
        End If
        'Insert Avoidance
        Dim avoidance As String = ""
        avoidance = DetectAvoidance(nounAndVerb.Item1)
        ' Even when avoidance applies, it is voiced only 40% of the time.
        If avoidance <> "" AndAlso rnd.NextDouble() < 0.4 Then
            Await TypeText(avoidance, Color.Plum)
            btnSend.Enabled = True
            Exit Sub
        End If

        ' Damn it musta been important
        If rnd.NextDouble() < 0.25 Then
            ' RecallTopic gives "" when no topic survived decay, letting the handler continue.
            Dim memory As String = RecallTopic()
            If memory <> "" Then
                AppendText(memory & vbCrLf & vbCrLf, Color.LightPink)
                btnSend.Enabled = True
                Exit Sub
            End If
        End If

        'Delayeds
        ' manage past mentions
        Dim callback As String = DelayedCallback()
        If callback <> "" Then
            Await TypeText(callback, Color.Khaki)
            btnSend.Enabled = True
            Exit Sub
        End If

        'generate responses in priority order
        Dim bestScore As Integer = 0
        Dim responseText As String = ""

        'eliza-style phraser is first
        Dim elizaMatch As String = ElizaResponse(userInput)
        Dim elizaScore As Integer = GetKeywordScore(userInput)

        If elizaMatch <> "" AndAlso elizaScore >= bestScore Then
            bestScore = elizaScore
            responseText = elizaMatch
        End If

        'noun logic if not Eliza worthy
        'clean first
        Dim cleanedNoun = nounAndVerb.Item1
        ' Keeps letters and digits only, so "mom's" becomes "moms".
        cleanedNoun = System.Text.RegularExpressions.Regex.Replace(cleanedNoun, "[^a-zA-Z0-9]", "")
        If cleanedNoun <> "" Then
            ' The topic is remembered whether or not the noun reply is chosen.
            RememberTopic(cleanedNoun)

            ' Prefer high-weight topics first
            Dim nounScore As Integer = 1
            If keywordWeights.ContainsKey(cleanedNoun) Then nounScore = keywordWeights(cleanedNoun)
            If nounScore >= bestScore Then
                ' This call records the shared marker if absent, so after one noun reply later
                ' ones stop here while the marker is among the last 20 outputs; ElizaResponse's
                ' "my " rule shares it.
                If IsRepeatedOutput("tell me more about your") = True Then GoTo nah
                ' Skips a reply identical to one already given, even though the marker above is
                ' now recorded.
                If IsRepeatedOutput("tell me more about your " + cleanedNoun + ".") = True Then GoTo nah
                bestScore = nounScore
                ' InStr is 1-based and case-sensitive, and cleanedNoun is lowercase, so a
                ' capitalised noun returns 0 and skips the test. "i love her cat" finds "cat" at
                ' 12, and the 4 characters from 8 are "her ".
                Dim i As Integer = InStr(1, userInput, cleanedNoun)
                If i > 4 AndAlso Mid(userInput, i - 4, 4) = "her " Then
                    responseText = "tell me more about her " & cleanedNoun & "."
                    IsRepeatedOutput("tell me more about her")
                ElseIf nounAndVerb.Item1 = "you" Then
                    responseText = "tell me more about " & cleanedNoun & "."
                    IsRepeatedOutput("tell me more about your")
                ElseIf nounAndVerb.Item1 = "that" Then
                    responseText = "tell me more about " & cleanedNoun & "."
                    IsRepeatedOutput("tell me more about your")
                Else
                    responseText = "tell me more about your " & cleanedNoun & "."
                    IsRepeatedOutput("tell me more about your")
                End If
            End If
nah:
        End If

        'Final output or fallback
        If responseText <> "" Then
            responseText = MaybeUseName(responseText)
            ' rnd.Next excludes 16, so qbColors is indexed from 8 to 15.
            Await TypeText(responseText, qbColors(rnd.Next(8, 16)))
            btnSend.Enabled = True
            Exit Sub
        End If

        ' Reached only without a keyword or noun reply; the goal reminder gets a 20% chance and is
        ' skipped if already said recently.
        If rnd.NextDouble() < 0.2 Then
            Dim goalMemory = RecallGoal()
            If goalMemory <> "" AndAlso Not IsRepeatedOutput(goalMemory) Then
                Await TypeText(goalMemory, Color.LightSteelBlue)
                btnSend.Enabled = True
                Exit Sub
            End If
        End If


        If rnd.NextDouble() < 0.1 Then
            ' ask user to elaborate.
            Dim probes = {
                    "please tell me more.",
                    "can you explain that further?",
                    "how does that make you feel?",
                    "why do you say that?",
                    "let's talk more about that."
                }
            Await TypeText(probes(rnd.Next(probes.Length)), qbColors(rnd.Next(8, 16)))
            btnSend.Enabled = True
            Exit Sub
        End If

        'random phrase
        Dim finalText As String = ""
        ' Makes up to phrases.Length random picks; if every pick was already seen, the last one is
        ' used anyway.
        For attempt As Integer = 1 To phrases.Length
            finalText = phrases(rnd.Next(phrases.Length))
            ' history is one concatenated string, so this is a substring search over recent
            ' phrases run together.
            If Not history.Contains(finalText) Then Exit For
        Next

        ' Over 1000 characters, the oldest 50 are dropped before appending, keeping history
        ' roughly bounded.
        If history.Length > 1000 Then history = history.Substring(50)
        history &= finalText

        Dim fallbackIndex As Integer = rnd.Next(8, 16)

        ' Apply confusion (for both fail-states and normal phrases)
        Dim confusedText As String = Await ApplyCorrection(finalText)
        Await TypeText(confusedText, qbColors(fallbackIndex))
        ' Only this fallback path queues the input for later callbacks and writes a therapist
        ' note.
        QueueDelayedCallback(userInput)
        AddTherapistNote(userInput)
        btnSend.Enabled = True
    End Sub


End Class
