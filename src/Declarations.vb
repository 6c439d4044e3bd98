Module Declarations
    ''' <summary>
    ''' Declared without New, so rnd holds Nothing until some code assigns a Random to it, and
    ''' calling rnd.Next before that throws NullReferenceException. rng below is created as soon as
    ''' the module initializes.
    ''' </summary>
    Public rnd As Random
    ''' <summary>
    ''' A DateTime field defaults to DateTime.MinValue until it is assigned, so an elapsed-time
    ''' check such as DateTime.Now - lastCallbackTime gives a very large span before the first
    ''' assignment.
    ''' </summary>
    Public lastCallbackTime As DateTime
    ''' <summary>
    ''' ReadOnly fixes which Random object the field refers to, not that object's state, so each
    ''' Next call advances the same shared sequence. rng.Next(n) returns 0 to n-1, so
    ''' rng.Next(arr.Length) is a valid index for any non-empty array. For example, on
    ''' talkingResponses it gives 0 to 29. On an empty array it returns 0, and indexing that array
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Public ReadOnly rng As New Random()
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so concatenating onto it or calling string
    ''' methods on it works before anything has been stored.
    ''' </summary>
    Public history As String = ""
    ''' <summary>
    ''' This is a plain string, and nothing in this module limits it to the listed labels. Those
    ''' labels are different words from the emotion keys anger, sadness, anxiety and positive used
    ''' by emotionWeights and responses, so looking up "angry" in responses finds no entry.
    ''' </summary>
    Public currentMood As String = "neutral" ' neutral, happy, sad, angry, anxious
    ''' <summary>
    ''' userHistory and compHistory are two independent lists. Nothing here keeps their lengths
    ''' equal, so matching them by index only works if callers add to both in step.
    ''' </summary>
    Public userHistory As New List(Of String)
    ''' <summary>
    ''' Like userHistory, this list starts empty and has no size limit here, so it keeps growing for
    ''' as long as entries are added.
    ''' </summary>
    Public compHistory As New List(Of String)
    ''' <summary>
    ''' The element type is nested inside Form1, so this module depends on Form1 declaring
    ''' TherapistNote, and renaming or moving that type must be mirrored here.
    ''' </summary>
    Public therapistNotes As New List(Of Form1.TherapistNote)
    ''' <summary>
    ''' Same dependency on Form1, this time on its nested StatementRecord type. The list starts
    ''' empty, and its order is simply the order in which entries are added.
    ''' </summary>
    Public statementHistory As New List(Of Form1.StatementRecord)
    ''' <summary>
    ''' Because of StringComparer.OrdinalIgnoreCase, "Work" and "WORK" name the same entry. Calling
    ''' Add with a key that differs from an existing one only in case throws ArgumentException,
    ''' while topicMemory(key) = value overwrites the existing entry.
    ''' </summary>
    Public topicMemory As New Dictionary(Of String, Form1.TopicInfo)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' A first-in, first-out queue, so strings come out in the order they were enqueued. Dequeue
    ''' and Peek on an empty queue throw InvalidOperationException, so callers need Count &gt; 0
    ''' first.
    ''' </summary>
    Public delayedQueue As New Queue(Of String)
    ''' <summary>
    ''' Begins as an empty string rather than Nothing, so String.IsNullOrEmpty(userName) is True at
    ''' start and string operations on it do not throw.
    ''' </summary>
    Public userName As String = ""
    ''' <summary>
    ''' Unlike topicMemory, this dictionary uses the default case-sensitive comparer, so "Exercise"
    ''' and "exercise" would be two separate goals. Looking up a missing key with the indexer throws
    ''' KeyNotFoundException, while TryGetValue returns False.
    ''' </summary>
    Public longTermGoals As New Dictionary(Of String, Form1.GoalInfo)

    ''' <summary>
    ''' Holds 30 entries, indexed 0 to 29. The field is not ReadOnly, so besides changing single
    ''' elements, code can replace the whole array, and a later random index must then be based on
    ''' the new Length.
    ''' </summary>
    Public talkingResponses() As String =
    {
        "That’s okay. Talking can help.",
        "Sometimes talking things out is enough.",
        "You don’t need a special reason to talk.",
        "I’m here to listen.",
        "It’s fine to just say what’s on your mind.",
        "What made you feel that way?",
        "What do you notice as you’re talking?",
        "Does talking feel helpful right now?",
        "Sometimes talking reveals more than we expect.",
        "What do you think you’re really talking around?",
        "Go on—I’m listening.",
        "You can keep talking if you’d like.",
        "Take your time.",
        "Say whatever comes to mind.",
        "There’s no rush.",
        "A lot of people do that.",
        "That’s pretty normal.",
        "Sometimes we talk just to sort things out.",
        "That happens more often than you think.",
        "It doesn’t have to lead anywhere.",
        "What started the thought?",
        "Is there something underneath it?",
        "Where do you think it’s coming from?",
        "What do you feel as you’re saying it?",
        "Does anything stand out to you?",
        "That’s allowed, you know.",
        "Talking is underrated.",
        "Nothing wrong with that.",
        "Sometimes that’s how clarity starts.",
        "It beats keeping it all in."
    }

    ''' <summary>
    ''' Holds 30 entries that mix follow-up questions with short affirmations. As with
    ''' talkingResponses, the field can be reassigned because it is not ReadOnly.
    ''' </summary>
    Public thisisinterestingResponses() As String =
    {
        "What part do you find interesting?",
        "Interesting in what way?",
        "Tell me more about that.",
        "What caught your attention?",
        "I’m curious—what stands out to you?",
        "What about it feels interesting to you?",
        "How does that make you feel?",
        "Why do you think it caught your interest?",
        "What does that mean for you?",
        "Is there something about it that resonates with you?",
        "I’m glad you find it interesting.",
        "That’s good to hear.",
        "I’m happy it caught your attention.",
        "It sounds like it connected with you.",
        "That’s worth exploring.",
        "Yeah, it is.",
        "I can see why.",
        "That makes sense.",
        "It definitely is.",
        "I thought so too.",
        "Interesting can be a good sign.",
        "That’s one way to put it.",
        "Curiosity is a good place to start.",
        "Interesting… go on 🙂",
        "That’s how it usually begins.",
        "Would you like to explore it further?",
        "Do you want to keep talking about it?",
        "Where do you think this could lead?",
        "What would you like to look at next?",
        "Should we dig into it a bit more?"
    }

    ''' <summary>
    ''' Holds 29 entries, indexed 0 to 28. They range from full replies that hand the question back
    ''' to the user to single words such as "Good." and "Fine.".
    ''' </summary>
    Public howareyouResponses() As String =
    {
        "I'm doing fine, thank you.",
        "I’m well. How about you?",
        "I’m okay. Thanks for asking.",
        "Doing alright today.",
        "I’m fine. What about you?",
        "I’m doing pretty well! How are you?",
        "Not bad at all. How’s your day going?",
        "I’m good—thanks for asking.",
        "All things considered, I’m doing well.",
        "I’m hanging in there 🙂",
        "I’m here and ready to listen. How are you feeling?",
        "I’m doing fine. What’s been going on with you?",
        "I’m well. How are things feeling for you today?",
        "I’m okay. What made you ask?",
        "I’m here with you. How are you right now?",
        "Still functioning!",
        "Surviving the day so far.",
        "Doing better now that you’re here.",
        "Can’t complain… too much.",
        "I’ve been worse.",
        "Good.",
        "Okay.",
        "Fine.",
        "Alright.",
        "Doing well.",
        "I’m doing fine—what about you?",
        "I’m alright. How are you feeling today?",
        "I’m good. What’s on your mind?",
        "I’m here to help. How are you?"
    }

    ''' <summary>
    ''' Holds 26 greetings, and the last three are one-word forms. Several of them end in a
    ''' question, so a greeting drawn from here can also open the conversation.
    ''' </summary>
    Public helloResponses() As String =
    {
        "Hello. How are you today?",
        "Hi there.",
        "Hello! What’s on your mind?",
        "Hey. How can I help you?",
        "Hello. It’s good to hear from you.",
        "Hi. What would you like to talk about today?",
        "Hello. How are you feeling right now?",
        "Hey there. What’s been happening lately?",
        "Hi 🙂",
        "Well hello there.",
        "Hey! What’s up?",
        "Hello there.",
        "Hey, how’s it going?",
        "Hi. What brings you here today?",
        "Hello. What’s been on your mind lately?",
        "Hi. Is there something specific you’d like to explore?",
        "Hello. How are things going for you?",
        "Hello—what made you reach out?",
        "Hi. What’s important to you right now?",
        "Hello. What would you like to start with?",
        "Hey! Nice to see you.",
        "Hello 🙂 Ready to talk?",
        "Hi. I’m listening.",
        "Hello.",
        "Hi.",
        "Hey."
    }

    ''' <summary>
    ''' ReadOnly stops the field from being pointed at another array after initialization. The ten
    ''' elements, indexed 0 to 9, can still be overwritten individually, for example with
    ''' goodmorningResponses(0) = "...".
    ''' </summary>
    Public ReadOnly goodmorningResponses() As String =
{
    "Good morning! How are you feeling today?",
    "Good morning 🙂 What’s on your mind?",
    "Morning! I hope you’re doing well today.",
    "Good morning. How did you sleep?",
    "Morning! What would you like to talk about?",
    "Good morning! How’s your day starting out?",
    "Morning 🙂 Anything interesting happening today?",
    "Good morning. What’s been going on with you?",
    "Morning! How are you feeling right now?",
    "Good morning! I’m here if you’d like to talk."
}

    ''' <summary>
    ''' Holds ten sign-off lines, and several of them wish the user rest or sleep. The same ReadOnly
    ''' rule applies: the array reference is fixed, but its elements are not.
    ''' </summary>
    Public ReadOnly goodnightResponses() As String =
{
    "Good night. I hope you get some rest.",
    "Good night 🙂 Sleep well.",
    "Night. I’ll be here if you want to talk again tomorrow.",
    "Good night! Take care of yourself.",
    "Good night. I hope tomorrow is a better day.",
    "Night 🙂 Try to get some good sleep.",
    "Good night. Thanks for talking with me.",
    "Good night! Rest well and be kind to yourself.",
    "Night. I hope you can relax and unwind.",
    "Good night 🙂 Talk to you again soon."
}

    ''' <summary>
    ''' Holds ten remarks about rest and tiredness, some phrased as questions about recent sleep.
    ''' The field is ReadOnly, so it always refers to this same array.
    ''' </summary>
    Public ReadOnly sleepResponses() As String =
{
    "It sounds like you could use some rest.",
    "Getting enough sleep can really make a difference.",
    "Sleep is important. How has your rest been lately?",
    "It might help to slow down and try to relax a bit.",
    "Rest can be helpful when things feel overwhelming.",
    "Being tired can make everything feel harder.",
    "Do you feel like you’ve been sleeping well recently?",
    "Sometimes a little rest can help clear your thoughts.",
    "Sleep can be a good way to reset.",
    "Are you feeling exhausted right now?"
}

    ''' <summary>
    ''' Holds ten replies to disagreement. Most end with a question that asks the user to explain
    ''' their view, and the others invite it as a statement.
    ''' </summary>
    Public ReadOnly ibegtodifferResponses() As String =
{
    "That’s okay — people can see things differently. What’s your perspective?",
    "I see. Can you tell me what you disagree with?",
    "That’s fair. What feels different to you?",
    "Alright. I’d like to understand your point of view.",
    "I understand. What makes you see it another way?",
    "That’s interesting. Can you explain how you see it?",
    "I appreciate you saying that. What’s your take?",
    "Okay. What part do you see differently?",
    "I may have misunderstood. Can you clarify your thoughts?",
    "That’s valid. Tell me more about where you’re coming from."
}

    ''' <summary>
    ''' Holds ten entries, and every one of them ends with a question mark. This makes it a pool of
    ''' prompts that keep the user talking after they disagree.
    ''' </summary>
    Public ReadOnly disagreeResponses() As String =
{
    "I understand you see it differently. Can you tell me more?",
    "That’s fair. What makes you disagree?",
    "I see your point. Can you explain why you think that?",
    "Okay, I understand you feel differently. Can you expand on that?",
    "I hear you. What part do you see differently?",
    "Thanks for sharing your view. Can you clarify your perspective?",
    "I may have misunderstood. How do you see it?",
    "That makes sense. Can you give me more details?",
    "I see. What leads you to think that way?",
    "I appreciate your perspective. Can you explain further?"
}

    ''' <summary>
    ''' Holds ten replies to a challenging statement. All but one end in a question, and each asks
    ''' for the reasoning behind the user's view.
    ''' </summary>
    Public ReadOnly challengeResponses() As String =
{
    "Interesting point. Can you explain why you think that?",
    "I see. What makes you feel that way?",
    "That’s an unusual perspective. Can you elaborate?",
    "I hear you, but I’d like to understand your reasoning better.",
    "Okay, but what leads you to that conclusion?",
    "That’s a bold statement. Can you explain your thinking?",
    "I understand your view. Can you provide more details?",
    "Hmm, I’m curious why you think that way. Can you clarify?",
    "That’s worth exploring. What makes you see it differently?",
    "I appreciate your opinion. Can you tell me more about it?"
}

    ''' <summary>
    ''' Each of the ten entries disclaims blame and then either asks for more or offers to listen.
    ''' </summary>
    Public ReadOnly dontblamemeResponses() As String =
{
    "I’m not blaming you. I just want to understand.",
    "That’s okay — I’m not placing any blame.",
    "I’m not here to blame anyone. Can you tell me more?",
    "I’m not blaming you. I’m just trying to follow what you’re saying.",
    "No blame intended. I’d like to understand your point of view.",
    "I’m not blaming you at all. Let’s talk it through.",
    "I’m not blaming you. I’m here to listen.",
    "I don’t mean to blame you. Can you help me understand?",
    "I’m not assigning blame. I’m just curious about your perspective.",
    "There’s no blame here. I want to understand what you mean."
}

    ''' <summary>
    ''' Holds ten reassurances that the listener is not judging, arguing or pressuring. The field is
    ''' ReadOnly, like the other ten-line pools above.
    ''' </summary>
    Public ReadOnly defensiveResponses() As String =
{
    "I’m not trying to put you on the spot. I just want to understand.",
    "It’s okay — there’s no pressure to explain anything you don’t want to.",
    "I’m not judging you. I’m just listening.",
    "There’s no need to defend yourself here. I’m here to understand.",
    "I’m not criticizing you. I’m interested in your perspective.",
    "That’s alright. We can take this at your pace.",
    "I’m not arguing with you. I just want to follow what you’re saying.",
    "It’s okay if this feels sensitive. I’m here to listen.",
    "No worries — I’m not making assumptions.",
    "You don’t need to justify yourself. I’m here to understand."
}

    ''' <summary>
    ''' Holds ten replies to an apology, and each one tells the user no apology is needed or thanks
    ''' them.
    ''' </summary>
    Public ReadOnly apologyResponses() As String =
{
    "That’s okay — there’s no need to apologize.",
    "No worries at all.",
    "It’s alright. Thank you for saying that.",
    "You don’t need to apologize. I understand.",
    "That’s okay. We can just keep talking.",
    "No problem. I appreciate you sharing that.",
    "It’s all good. Let’s continue.",
    "There’s nothing to be sorry about.",
    "That’s okay. I’m glad you said something.",
    "I understand. Thank you for telling me."
}


    ''' <summary>
    ''' Declaring the type as String() after As produces the same array type as () placed after the
    ''' field name. This pool has 12 entries, indexed 0 to 11, and is not ReadOnly.
    ''' </summary>
    Public couldhaveResponses As String() =
{
    "Yeah, that was definitely an option.",
    "True, that could have worked.",
    "Maybe, but hindsight is 20/20.",
    "Possibly, yeah.",
    "That might have been better.",
    "Hard to say now.",
    "Could have, sure.",
    "Yeah… maybe next time.",
    "That’s one way to look at it.",
    "I guess so.",
    "It’s possible.",
    "That’s fair."
}

    ''' <summary>
    ''' Holds 13 entries, indexed 0 to 12, so it is one longer than the 12-entry pools around it.
    ''' The replies are short acknowledgements.
    ''' </summary>
    Public didntResponses As String() =
{
    "Okay, I understand.",
    "Got it.",
    "Alright.",
    "That happens.",
    "Fair enough.",
    "I see.",
    "Thanks for clarifying.",
    "Understood.",
    "Alright, noted.",
    "That’s good to know.",
    "Okay, thanks for telling me.",
    "No worries.",
    "Alright then."
}

    ''' <summary>
    ''' Holds 12 replies that validate being upset. None of them asks a question.
    ''' </summary>
    Public igotupsetResponses As String() =
{
    "That’s understandable.",
    "I get why that would be upsetting.",
    "That makes sense.",
    "Yeah, that can be tough.",
    "I hear you.",
    "Anyone might feel that way.",
    "That’s a natural reaction.",
    "I can see how that happened.",
    "It happens to the best of us.",
    "Thanks for being honest about it.",
    "I understand.",
    "That couldn’t have been easy."
}

    ''' <summary>
    ''' Holds 12 short positive acknowledgements. The last one, "That makes sense.", also appears in
    ''' other pools in this module.
    ''' </summary>
    Public goodformeResponses As String() =
{
    "That’s great!",
    "Sounds like a win.",
    "Glad to hear that.",
    "That’s a good thing.",
    "Nice!",
    "Happy for you.",
    "That works out well.",
    "Good to know.",
    "That’s encouraging.",
    "Awesome.",
    "Glad it’s beneficial.",
    "That makes sense."
}

    ''' <summary>
    ''' Holds 12 replies to the user being hurt by someone. They express concern rather than asking
    ''' for details.
    ''' </summary>
    Public punchedmeResponses As String() =
{
    "I’m really sorry that happened to you.",
    "That sounds serious.",
    "That’s not okay.",
    "I’m sorry you went through that.",
    "That must have been upsetting.",
    "You didn’t deserve that.",
    "That sounds painful.",
    "I’m glad you’re telling me.",
    "That shouldn’t have happened.",
    "That must have been hard to deal with.",
    "I hope you’re okay now.",
    "That’s concerning."
}
    ''' <summary>
    ''' Holds 12 brief exclamations and check-ins about pain. Only "Are you okay?" is phrased as a
    ''' direct question about the user's state.
    ''' </summary>
    Public ouchResponses As String() = {
"Ouch!",
"That hurt, huh?",
"Are you okay?",
"Yikes.",
"That sounds painful.",
"Oof.",
"Sorry about that.",
"Hope you’re alright.",
"That didn’t feel good.",
"Uh oh.",
"That must’ve stung.",
"Yow."
}
    ''' <summary>
    ''' Holds 12 entries. Only the first is a question, and the others acknowledge what the user
    ''' thought.
    ''' </summary>
    Public ithoughtResponses As String() = {
"What did you think?",
"That makes sense.",
"I see where you’re coming from.",
"That’s understandable.",
"Yeah, I get that.",
"I can follow that.",
"That’s fair.",
"I hear you.",
"Okay.",
"I understand.",
"That’s one way to look at it.",
"I see."
}
    ''' <summary>
    ''' Holds 12 short agreeable acknowledgements. None of them asks for more input.
    ''' </summary>
    Public sureResponses As String() = {
"Great!",
"Alright.",
"Sounds good.",
"Okay then.",
"Perfect.",
"Got it.",
"Sure thing!",
"Fine by me.",
"Cool.",
"Alrighty.",
"Okay!",
"Very well."
}
    ''' <summary>
    ''' Holds 12 replies that accept what the user insists on. Several of them repeat wording used
    ''' in the sure and ithought pools.
    ''' </summary>
    Public iswearResponses As String() = {
"I believe you.",
"Okay, got it.",
"Fair enough.",
"I trust you.",
"Alright, I hear you.",
"Understood.",
"Sure thing.",
"I get that.",
"Okay, thanks for clarifying.",
"Noted.",
"Alright then.",
"I see."
}
    ''' <summary>
    ''' Holds 55 unrelated whimsical lines, indexed 0 to 54. They are unconnected to the
    ''' conversation topic, and since the field is not ReadOnly, code can replace it.
    ''' </summary>
    Public nonsenseMessages() As String = {
"Look! A duck!",
"Did you see that flying taco?",
"I think my shoes are plotting against me.",
"Bananas are not just fruit, they’re life.",
"The cat just joined a rock band.",
"Watch out! Invisible spaghetti incoming!",
"I accidentally spoke fluent penguin.",
"My coffee is judging me silently.",
"Beware of the dancing giraffes!",
"I just saw a cloud doing taxes.",
"Why is there a llama on my roof?",
"Time travelers left a note for us.",
"I think the toaster is alive.",
"Aliens stole my homework again.",
"The fridge whispered a secret to me.",
"Unicorns are having a meeting in my backyard.",
"I accidentally swapped socks with a raccoon.",
"The moon is auditioning for a soap opera.",
"A jellybean just winked at me.",
"My keyboard is learning martial arts.",
"The ceiling just winked.",
"I found a worm giving a TED talk.",
"Do plants gossip when we’re not looking?",
"A pancake just ran past my window.",
"The clouds are playing chess.",
"I think my pencil is alive.",
"A rainbow just high-fived me.",
"I saw a fish doing yoga.",
"My shoes just joined a flash mob.",
"The carpet is plotting a surprise party.",
"A llama just texted me 'sup'.",
"The walls are conspiring with the ceiling.",
"I swear my chair just sighed.",
"A banana just sang me a lullaby.",
"I think my socks have a secret society.",
"The teapot challenged me to a duel.",
"A sandwich just waved hello.",
"The lamp is giving motivational speeches.",
"I saw a cookie moonwalking.",
"The umbrella is now my life coach.",
"A pencil just asked for a vacation.",
"My backpack is writing a novel.",
"The floor just winked at me.",
"I saw a turtle riding a skateboard.",
"The refrigerator just told me a joke.",
"A cloud is wearing sunglasses.",
"I think the mirror is plotting something.",
"The chair just gave me advice.",
"A carrot just sent me an email.",
"The ceiling fan just winked.",
"I found a snail running a marathon.",
"My cat is auditioning for Broadway.",
"A sandwich is now my roommate.",
"The pen refuses to work until Monday.",
"I saw a hat dancing in the street."
}

    ''' <summary>
    ''' Holds 37 free-form remarks and questions. They are stored exactly as written, with mixed
    ''' capitalisation and some without end punctuation, so any text built around one keeps that
    ''' casing.
    ''' </summary>
    Public phrases() As String = {
"What does that make you think?",
"have you thought much about the end result of that?",
"maybe we should talk about something else.",
"you realize I only listen to you since it's my job. But go on.",
"if that's entirely true, you would have made more of a point.",
"pretending you are your guardian angel, tell me your opinion.",
"what if you were to walk off a cliff today?",
"are you aware of your surroundings much?",
"if you were, you'd understand I might not be",
"time for you to get a break for a while.",
"how come you always say dumb responses?",
"You come here to share your problems with me.",
"Is there something I should know?",
"maybe you should tell me things in more detail.",
"Is that really the reason?",
"do you even trust me?",
"It's OK. I understand. It's my job to understand. My job is to help you.",
"more secrets, less mumbo-jumbo, OK.",
"I don't know why I even try. Wait, I do, It's my job.",
"Is there something you'd rather be talking about?",
"I look like this :-) but even us psychologists lie.",
"You know what I think?",
"There was a cat that wore a hat and sat on mat and it was fat and that was that.",
"You need a vacation.",
"There's a pot of gold at the end of every rainbow.",
"When is groundhog day?",
"You need to look at the big picture.",
"what was accomplished?",
"You should be more assertive",
"You should finish something",
"Don't you even pay attention to your instincts? They're there to help you.",
"You don't understand how others see you",
"What's your ultimate goal?",
"You tend to concentrate too much on one thing and forget another thing: Comb hair, ignore teeth. You're nice, but think too fast...",
"Do you try many new things?",
"Want my advice? Take a philosphy class.",
"I think your dog understands you better than most people."
}

    '===[ qb64-like 16 colors ]===
    Public qbColors() As Color = {
    Color.Black, Color.Blue, Color.Green, Color.Cyan,
    Color.Red, Color.Magenta, Color.Brown, Color.LightGray,
    Color.DarkGray, Color.LightBlue, Color.LightGreen, Color.LightCyan,
    Color.LightCoral, Color.LightPink, Color.Yellow, Color.White
}

    ' ========== welldeifien 'nouns":keysearch ==========
    Public commonVerbs As String() = {
"am", "are", "is", "feel", "think",
"hate", "love", "want", "need", "have",
"miss", "like", "know", "worries", "do"
}


    '==========uh, we keep it if pipple taling abou pplaceso==========
    Public noRealNouns As String() = {"matter"}
    ' ===== 'keysearch' & 'nouns' =====
    Public emotionWeights As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
    {"anger", 0}, {"sadness", 0}, {"anxiety", 0}, {"positive", 0}
}

    ''' <summary>
    ''' Keys are matched with OrdinalIgnoreCase, so keywordWeights("HATE") returns 6. The values
    ''' rank words from 1 for "you" up to 6 for "hate", "angry" and "sad". The mother, father, job,
    ''' work and boss entries carry the same values as the nouns dictionary that follows. A missing
    ''' key throws KeyNotFoundException through the indexer, so lookups of arbitrary words need
    ''' TryGetValue or ContainsKey.
    ''' </summary>
    Public keywordWeights As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
    {"mother", 5}, {"father", 5},
    {"job", 4}, {"work", 4}, {"boss", 4},
    {"hate", 6}, {"angry", 6}, {"sad", 6},
    {"afraid", 5},
    {"feel", 3}, {"think", 2},
    {"because", 3},
    {"you", 1}
}
    ' ===== all('nouns') & 'overwrite' =====
    Public nouns As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
    {"mother", 5}, {"father", 5},
    {"job", 4}, {"work", 4}, {"boss", 4}
}

    '=== [Synonym ][phrases] ===
    Public ReadOnly phraseSynonymGroups As New List(Of String()) From
    {
        New String() {"how are you", "how r u", "hows it going", "how is it going", "are you okay", "you okay", "you alright"},
        New String() {"whats up", "what is up", "sup", "wassup", "what's up"},
        New String() {"good morning", "morning"},
        New String() {"good night", "night"}
    }

    '=== [Irregular][verbs] map ===
    Public ReadOnly irregularVerbs As New Dictionary(Of String, String) From {
    {"am", "be"}, {"is", "be"}, {"are", "be"}, {"was", "be"}, {"were", "be"}, {"been", "be"}, {"being", "be"},
    {"ate", "eat"}, {"eaten", "eat"}, {"eating", "eat"},
    {"ran", "run"}, {"running", "run"},
    {"did", "do"}, {"done", "do"}, {"doing", "do"},
    {"had", "have"}, {"having", "have"},
    {"felt", "feel"}, {"feeling", "feel"}, {"said", "say"}, {"saying", "say"}, {"went", "go"}, {"going", "go"}
}

    ' === [Noun][indicators] ===
    Public ReadOnly nounIndicators As New HashSet(Of String) From {
    "my", "the", "a", "an", "your", "his", "her", "their", "our", "this", "that"
}
    ' ===== [Private]state over'actions' =====
    Public ReadOnly MentionPhrases As String() = {
"you mentioned",
"you brought up",
"you talked about",
"you referred to",
"you mentioned earlier",
"you said something about",
"you touched on"
}

    ''' <summary>
    ''' These seven entries start with a capital letter and end with punctuation, so each can stand
    ''' alone as a complete sentence. By contrast, MentionPhrases above holds lowercase fragments
    ''' with no closing punctuation.
    ''' </summary>
    Public ReadOnly FollowUpPhrases As String() = {
"Tell me more about that.",
"Would you like to expand on that?",
"Can you say more about it?",
"What stands out most about it?",
"How do you feel about that now?",
"What made it important to you?",
"What comes to mind when you think about it?"
}
    ' ===== [Responses by][emotionCategory] ===== 
    Public responses As New Dictionary(Of String, List(Of String)) From {
    {"anger", New List(Of String) From {
        "you sound angry. what is making you feel this way?",
        "you sound angry. do you want to tell me what set this off?",
        "it seems like something really frustrated you. what happened?",
        "i hear a lot of anger in what you're saying. what's been bothering you most?",
        "it sounds like you're feeling upset or irritated. what's causing that?"
    }},
    {"sadness", New List(Of String) From {
        "you sound sad. do you want to talk about what's weighing on you?",
        "it seems like you're feeling down. what's been going on?",
        "you sound sad. do you want to talk about it?",
        "i hear sadness in your words. do you want to share more?",
        "it sounds like something has been hurting you. i'm here if you want to talk."
    }},
    {"anxiety", New List(Of String) From {
        "you seem anxious. what are you worried about?",
        "you seem anxious. what's been on your mind lately?",
        "it sounds like you're feeling worried or tense. what's making you feel this way?",
        "i notice some anxiety in what you're saying. what are you most concerned about right now?",
        "you sound uneasy. is there something specific you're worried about?"
    }},
    {"positive", New List(Of String) From {
        "you sound fairly positive. what has been going well?",
        "you sound positive. what's been making you feel good?",
        "it seems like things are going well for you. want to share more?",
        "i hear a positive tone. what's been bringing you joy?",
        "you sound upbeat. what’s been going right lately?"
    }}
}
End Module
