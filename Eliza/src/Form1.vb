' A rule-based chat window: each line the user sends is logged, answered by GetResponse, shown in
' the transcript and spoken aloud. GetResponse first handles fixed commands: resetting or changing
' the saved name, showing the mood chart, asking about mood, and exporting the chat. Otherwise it
' tries the regex patterns in responses and fills a random template with the captured groups.
' Matches also feed moodTally and the short-term memory list. The mood chart and the memory recall
' read back that shared state, and the user's name persists in a text file between runs.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Speech.Synthesis
Imports System.Windows.Forms.DataVisualization.Charting


Public Class Form1
    Dim rand As New Random()
    Dim synthesizer As New SpeechSynthesizer()
    ''' <summary>
    ''' Captured phrases from matched input. Emotional entries are kept for the whole session, and
    ''' all others are pruned ten minutes after they were stored.
    ''' </summary>
    Dim memory As New List(Of (Text As String, Time As Date, IsEmotional As Boolean, Mood As String))
    Dim userName As String = ""
    Dim nameFilePath As String = "username.txt"
    Dim logFilePath As String = "conversation_log.txt"
    ''' <summary>
    ''' Counts how many matched lines contained each emotion name from emotionKeywords; the mood
    ''' summary and the chart read it.
    ''' </summary>
    Dim moodTally As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Matched by substring against the lowercased first capture, and the first key in enumeration
    ''' order wins. So "unhappy" maps to sadness before the later "happy" key is reached.
    ''' </summary>
    Dim emotionKeywords As New Dictionary(Of String, String) From {
    {"sad", "sadness"},
    {"unhappy", "sadness"},
    {"depressed", "sadness"},
    {"anxious", "anxiety"},
    {"angry", "anger"},
    {"mad", "anger"},
    {"lonely", "loneliness"},
    {"afraid", "fear"},
    {"scared", "fear"},
    {"worried", "anxiety"},
    {"hurt", "pain"},
    {"stressed", "stress"},
    {"happy", "happiness"},
    {"excited", "excitement"}
}


    Dim responses As New Dictionary(Of String, String()) From {
        {"My name is (.*)", {
            "Nice to meet you, {0}.",
            "Thank you for telling me your name, {0}.",
            "I'll remember that, {0}.",
            "Hello, {0}. It's a pleasure."
        }},
        {"I feel (.*)", {
            "Why do you feel {0}?",
            "What makes you feel {0}?",
            "How long have you been feeling {0}?"
        }},
        {"I need (.*)", {
            "Why do you need {0}?",
            "Would it really help you to get {0}?",
            "Are you sure you need {0}?"
        }},
        {"I'm (.*)", {
            "How long have you been {0}?",
            "Do you believe it's normal to be {0}?",
            "Why do you say you're {0}?"
        }},
        {"I am (.*)", {
            "How does being {0} affect you?",
            "Do you enjoy being {0}?",
            "What does being {0} mean to you?",
            "What makes you say you're {0}?"
        }},
        {"I have (.*)", {
            "How long have you had {0}?",
            "What do you think caused {0}?"
        }},
        {"Because (.*)", {
            "Is that the real reason?",
            "What other reasons come to mind?"
        }},
        {"I can't (.*)", {
            "What makes you think you can't {0}?",
            "Have you tried to {0}?"
        }},
        {"I (.*) my (mom|dad|sister|brother|friend|partner|husband|wife)", {
            "Tell me more about your relationship with your {1}.",
            "Why do you think you {0} your {1}?",
            "What has your {1} done to make you feel that way?"
        }},
        {"Hello", {
            "Hello there! How can I help you today?",
            "Hi! What's on your mind today?"
        }},
        {"\bHi\b", {
            "Hi! How are you feeling today?",
            "Hello! I'm here to listen."
        }},
        {"I (.*) you", {
            "Why do you {0} me?",
            "Can you explain why you {0} me?"
        }},
        {"You (.*) me", {
            "What makes you think I {0} you?",
            "Why do you believe I {0} you?"
        }},
        {"(.*)\?", {
            "Why do you ask that?",
            "What are your thoughts on that?",
            "Does that question interest you?"
        }},
        {"(.*)", {
            "Please tell me more.",
            "Let's change focus a bit... Tell me about your family.",
            "Can you elaborate on that?",
            "Why do you say that?",
            "I see.",
            "Very interesting.",
            "I understand."
        }}
    }

    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Dim input As String = txtInput.Text.Trim()
        If input = "" Then Exit Sub

        ' The user's line is logged before GetResponse runs, so the log file exists by the time
        ' "export chat" reads it.
        txtOutput.AppendText("You: " & input & Environment.NewLine)

        ' log the line
        AppendToLog("You: " & input)

        Dim response As String = GetResponse(input)
        txtOutput.AppendText("Eliza: " & response & Environment.NewLine & Environment.NewLine)

        ' log the line
        AppendToLog("Eliza: " & response)

        ' SpeakAsync queues the speech and returns, so the form stays responsive while the reply
        ' is spoken.
        synthesizer.SpeakAsync(response)


        txtInput.Clear()
    End Sub

    Private Sub AppendToLog(line As String)
        ' Relative path, so the log lands in the process's working directory; AppendAllText
        ' creates the file on first use.
        File.AppendAllText(logFilePath, $"[{DateTime.Now:HH:mm}] {line}{Environment.NewLine}")
    End Sub


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only a non-empty saved name produces the welcome greeting; otherwise the window starts
        ' silent.
        If IO.File.Exists(nameFilePath) Then
            userName = IO.File.ReadAllText(nameFilePath).Trim()
            If userName <> "" Then
                Dim greeting As String = $"Welcome back, {userName}. How are you feeling today?"
                txtOutput.AppendText("Eliza: " & greeting & Environment.NewLine & Environment.NewLine)
                synthesizer.SpeakAsync(greeting)
            End If
        End If
    End Sub

    Private Function GetResponse(input As String) As String
        input = input.Trim()

        ' --- Handle name memory ---
        If Regex.IsMatch(input, "reset my name", RegexOptions.IgnoreCase) Then
            userName = ""
            ' File.Delete does not throw when the file is already absent.
            File.Delete(nameFilePath)
            Return "Okay, I've forgotten your name. What should I call you now?"
        ElseIf Regex.IsMatch(input, "change my name to (.+)", RegexOptions.IgnoreCase) Then
            Dim newName = Regex.Match(input, "change my name to (.+)", RegexOptions.IgnoreCase).Groups(1).Value
            ' Lowercasing first makes ToTitleCase normalise all-caps input, e.g. "BLUE sky"
            ' becomes "Blue Sky".
            userName = CultureInfo.CurrentCulture.TextInfo.ToTitleCase(newName.ToLower())
            File.WriteAllText(nameFilePath, userName)
            Return $"Got it. I'll call you {userName} from now on."
        End If

        ' --- Handle memory ---
        memory = memory.Where(Function(m) m.IsEmotional OrElse DateDiff(DateInterval.Minute, m.Time, DateTime.Now) < 10).ToList()

        ' --- Handle mood chart ---
        If Regex.IsMatch(input, "show mood chart", RegexOptions.IgnoreCase) Then
            ShowMoodChart()
            Return "Here is your mood chart."
        End If

        ' --- Handle history insight ---
        If Regex.IsMatch(input, "how (am I|do I) feel", RegexOptions.IgnoreCase) OrElse input.ToLower().Contains("mood") Then
            If moodTally.Count = 0 Then
                Return "I haven’t picked up on any moods yet."
            Else
                ' OrderByDescending is stable, so on a tie the mood counted first in the
                ' dictionary's enumeration is reported.
                Dim topMood = moodTally.OrderByDescending(Function(kv) kv.Value).First().Key
                Dim emoji = GetEmojiForMood(topMood)
                Return $"You've seemed mostly {topMood} so far. {emoji}"
            End If
        End If

        ' --- Handle history export ---
        If Regex.IsMatch(input, "export chat", RegexOptions.IgnoreCase) Then
            Dim exportPath = "chat_export.html"
            ' HtmlEncode escapes the user's text so that it displays literally inside the pre
            ' block.
            Dim htmlLog = "<html><body><h2>Eliza Conversation Log</h2><pre>" & Net.WebUtility.HtmlEncode(File.ReadAllText(logFilePath)) & "</pre></body></html>"
            File.WriteAllText(exportPath, htmlLog)
            Return "Chat exported to HTML file."
        End If

        ' --- Pattern Matching ---
        For Each pattern In responses.Keys
            ' rand.Next(10) returns 0 to 9, so half the time the catch-all is skipped. That lets
            ' memory recall or the fallback answer instead. Because "(.*)" matches every input,
            ' this exit is the only way to reach the code after the loop.
            If pattern = "(.*)" AndAlso rand.Next(10) < 5 Then Exit For

            Dim match As Match = Regex.Match(input, pattern, RegexOptions.IgnoreCase)
            If match.Success Then
                ' Get a random response
                Dim options = responses(pattern)
                Dim template = options(rand.Next(options.Length))

                ' Extract groups
                Dim g1 = If(match.Groups.Count > 1, match.Groups(1).Value, "")
                Dim g2 = If(match.Groups.Count > 2, match.Groups(2).Value, "")

                ' Store name if pattern matches "My name is ..."
                If pattern.StartsWith("My name is") AndAlso g1 <> "" Then
                    userName = CultureInfo.CurrentCulture.TextInfo.ToTitleCase(g1.ToLower())
                    File.WriteAllText(nameFilePath, userName)
                End If

                ' Track detected emotion
                Dim lowerG1 = g1.ToLower()
                ' FirstOrDefault on KeyValuePair returns a default pair whose Value is Nothing
                ' when no keyword is found, which hasEmotion relies on.
                Dim detectedEmotion = emotionKeywords.FirstOrDefault(Function(kv) lowerG1.Contains(kv.Key)).Value
                Dim hasEmotion = detectedEmotion IsNot Nothing

                If hasEmotion Then
                    If Not moodTally.ContainsKey(detectedEmotion) Then
                        moodTally(detectedEmotion) = 0
                    End If
                    moodTally(detectedEmotion) += 1
                End If

                ' Mood for the memory entry
                Dim detectedMood As String = If(detectedEmotion IsNot Nothing, detectedEmotion, If(g2 <> "", g2, "general"))

                ' Log to memory
                If g1 <> "" Then memory.Add((g1, DateTime.Now, hasEmotion, detectedMood))

                ' Replace placeholders
                Dim reply = template.Replace("{0}", g1).Replace("{1}", g2)
                ' Add personal touch if name is known
                If userName <> "" AndAlso rand.Next(3) = 0 Then
                    reply &= " " & userName & "."
                End If

                Return reply
            End If
        Next

        ' If nothing matched, maybe refer to a past memory
        If memory.Count > 0 Then
            ' Emotional memories are preferred; a random memory of any kind is used only when none
            ' is emotional.
            Dim emotionalMemories = memory.Where(Function(m) m.IsEmotional).ToList()
            Dim pick = If(emotionalMemories.Any(), emotionalMemories(rand.Next(emotionalMemories.Count)), memory(rand.Next(memory.Count)))
            Dim memoryPrompts As String() = {
            "You once mentioned '{0}'—does that still affect you?",
            "Earlier you talked about '{0}'. Can we revisit that?",
            "I remember you said something about '{0}'. How is that going?"}
            Dim oldMemory = memoryPrompts(rand.Next(memoryPrompts.Length))
            If userName <> "" AndAlso rand.Next(3) = 0 Then
                oldMemory = userName & ", " & oldMemory
            End If
            ' The memory text is passed as a format argument, so braces in it are not parsed as
            ' placeholders.
            Return String.Format(oldMemory, pick.Text)
        End If


        ' Fallback
        Return If(userName <> "" AndAlso rand.Next(3) = 0, "I'm not sure I understand you fully, " & userName & ".", "I'm not sure I understand you fully.")

    End Function

    Private Function GetEmojiForMood(mood As String) As String
        ' Only the emotion names produced by emotionKeywords have emojis; any other mood gets the
        ' neutral face.
        Select Case mood.ToLower()
            Case "sadness" : Return "😢"
            Case "anxiety" : Return "😰"
            Case "anger" : Return "😠"
            Case "loneliness" : Return "😔"
            Case "fear" : Return "😨"
            Case "stress" : Return "😫"
            Case "happiness" : Return "😊"
            Case "excitement" : Return "😄"
            Case Else : Return "🫥"
        End Select
    End Function
    ''' <summary>
    ''' Opens a new modeless window on each call. Columns follow moodTally's enumeration order, and
    ''' an empty tally gives an empty chart.
    ''' </summary>
    Private Sub ShowMoodChart()
        ' Create mood chart
        Dim chart As New Chart()
        chart.Size = New Size(400, 300)
        chart.ChartAreas.Add(New ChartArea("Main"))

        Dim series As New Series("Mood")
        series.ChartType = SeriesChartType.Column
        series.IsValueShownAsLabel = True

        For Each entry In moodTally
            series.Points.AddXY(entry.Key, entry.Value)
        Next

        chart.Series.Add(series)

        ' Show in new form
        Dim chartForm As New Form()
        chartForm.Text = "Mood Chart"
        chartForm.Controls.Add(chart)
        chart.Dock = DockStyle.Fill
        chartForm.Show()
    End Sub

End Class
