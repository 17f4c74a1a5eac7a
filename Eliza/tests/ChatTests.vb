Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Xunit

''' <summary>
''' Drives the chat window as a user does, each test in a fresh working directory.
''' </summary>
Public Class ChatTests
    ''' <summary>
    ''' The fallback reply that the last test expects to see at least once across forty fresh
    ''' windows, where there is no remembered phrase to recall.
    ''' </summary>
    Const NotSure = "I'm not sure I understand you fully."
    ''' <summary>
    ''' Generic replies. The recall test skips past these to find the first reply with other
    ''' content, and also checks that every first reply in a fresh window is one of these or
    ''' NotSure.
    ''' </summary>
    ReadOnly catchAll As String() = {"Please tell me more.", "Let's change focus a bit... Tell me about your family.",
        "Can you elaborate on that?", "Why do you say that?", "I see.", "Very interesting.", "I understand."}

    Private Shared Function NewDirectory() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>
    ''' Moves the process into a fresh folder, so the relative files username.txt,
    ''' conversation_log.txt and chat_export.html start absent. A saved name is written before the
    ''' form is built, so the welcome-back greeting can be read as soon as Open returns.
    ''' </summary>
    Private Shared Function Open(Optional savedName As String = Nothing) As Eliza.Form1
        Directory.SetCurrentDirectory(NewDirectory())
        If savedName IsNot Nothing Then File.WriteAllText("username.txt", savedName)
        Dim form As New Eliza.Form1()
        ' PerformClick only raises Click when the button can be selected, and that needs the form
        ' to be visible.
        form.Show()
        Return form
    End Function

    ''' <summary>Types the line, presses Send and returns the reply.</summary>
    Private Shared Function Send(form As Form, line As String) As String
        form.Controls("txtInput").Text = line
        CType(form.Controls("btnSend"), Button).PerformClick()
        Return Output(form).Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Last().Substring("Eliza: ".Length)
    End Function

    Private Shared Function Output(form As Form) As String
        Return form.Controls("txtOutput").Text
    End Function

    <Fact>
    Public Sub SendShowsLineAndReplyOfFirstMatchingPattern()
        Using form = Open()
            Dim reply = Send(form, "I love my sister")
            Assert.Contains(reply, {"Tell me more about your relationship with your sister.",
                "Why do you think you love your sister?", "What has your sister done to make you feel that way?"})
            ' The whole output must be exactly the user's line, the reply and one blank line, and
            ' the input box must be cleared after sending.
            Assert.Equal($"You: I love my sister{Environment.NewLine}Eliza: {reply}{Environment.NewLine}{Environment.NewLine}", Output(form))
            Assert.Equal("", form.Controls("txtInput").Text)
            ' Both "this" and "nothing" contain the letters "hi", yet the reply must not be a
            ' greeting.
            Assert.DoesNotContain(Send(form, "this is nothing"), {"Hi! How are you feeling today?", "Hello! I'm here to listen."})
        End Using
    End Sub

    <Fact>
    Public Sub BlankLineAddsNothing()
        Using form = Open()
            ' Input made only of spaces must show nothing and must not create the log file.
            form.Controls("txtInput").Text = "   "
            CType(form.Controls("btnSend"), Button).PerformClick()
            Assert.Equal("", Output(form))
            Assert.False(File.Exists("conversation_log.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub EachLineIsLoggedWithItsTime()
        Using form = Open()
            Dim reply = Send(form, "I need a holiday")
            Dim log = File.ReadAllLines("conversation_log.txt")
            ' Exactly two log lines are expected, each stamped [HH:MM]. The reply is escaped
            ' because replies contain regex characters such as "." and "?".
            Assert.Equal(2, log.Length)
            Assert.Matches("^\[\d\d:\d\d\] You: I need a holiday$", log(0))
            Assert.Matches("^\[\d\d:\d\d\] Eliza: " & Regex.Escape(reply) & "$", log(1))
        End Using
    End Sub

    <Fact>
    Public Sub NameIsStoredChangedUsedAndForgotten()
        Using form = Open()
            Send(form, "My name is john smith")
            ' Each word's first letter is capitalised and the rest lowercased: "john smith"
            ' becomes "John Smith", and "JANE doe" becomes "Jane Doe".
            Assert.Equal("John Smith", File.ReadAllText("username.txt"))
            Assert.Equal("Got it. I'll call you Jane Doe from now on.", Send(form, "change my name to JANE doe"))
            Assert.Equal("Jane Doe", File.ReadAllText("username.txt"))
            ' The name is added to only some replies, so sixty sends are made and at least one
            ' must end with " Jane Doe.".
            Assert.Contains(Enumerable.Range(0, 60).Select(Function(i) Send(form, "I need rest")), Function(r) r.EndsWith(" Jane Doe."))
            Assert.Equal("Okay, I've forgotten your name. What should I call you now?", Send(form, "reset my name"))
            Assert.False(File.Exists("username.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub SavedNameIsWelcomedBack()
        Using form = Open("Ada Lovelace")
            Assert.Equal($"Eliza: Welcome back, Ada Lovelace. How are you feeling today?{Environment.NewLine}{Environment.NewLine}", Output(form))
        End Using
    End Sub

    <Fact>
    Public Sub GreetingAndRepliesAreSpoken()
        ' espeak-ng is put on PATH as a script that writes down what it is told to say.
        Dim bin = NewDirectory()
        Dim spoken = Path.Combine(bin, "spoken.txt")
        File.WriteAllText(Path.Combine(bin, "espeak-ng"), $"#!/bin/sh{vbLf}cat >> {spoken}; echo >> {spoken}{vbLf}")
        Process.Start("chmod", $"+x {bin}/espeak-ng").WaitForExit()
        Dim searchPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & searchPath)
        Try
            Using form = Open("Ada")
                Dim greeting = "Welcome back, Ada. How are you feeling today?"
                ' Speech finishes apart from the form, so the test waits up to five seconds for
                ' the first full line to be written.
                SpinWait.SpinUntil(Function() File.Exists(spoken) AndAlso File.ReadAllText(spoken).Contains(vbLf), 5000)
                Dim reply = Send(form, "I need a holiday")
                SpinWait.SpinUntil(Function() File.ReadAllLines(spoken).Length = 2, 5000)
                Assert.Equal({greeting, reply}, File.ReadAllLines(spoken))
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
    End Sub

    <Fact>
    Public Sub MoodIsTheMostTalliedEmotion()
        Using form = Open()
            Assert.Equal("I haven’t picked up on any moods yet.", Send(form, "how do I feel"))
            ' "worried" counts once toward anxiety, while "sad" and "unhappy" count twice toward
            ' sadness, so sadness wins 2 to 1.
            Send(form, "I am worried about work")
            Send(form, "I feel sad today")
            Send(form, "I feel unhappy")
            Assert.Equal("You've seemed mostly sadness so far. 😢", Send(form, "what is my mood"))
        End Using
    End Sub

    <Fact>
    Public Sub MoodChartShowsEachMoodCount()
        Using form = Open()
            Send(form, "I feel sad today")
            Send(form, "I am worried about work")
            Send(form, "I feel unhappy")
            Assert.Equal("Here is your mood chart.", Send(form, "show mood chart"))
            ' The chart window is found among the open forms by its title and is disposed when the
            ' block ends.
            Using chartForm = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Mood Chart")
                Dim points = CType(chartForm.Controls(0), Chart).Series.Single().Points
                ' Sadness was tallied first and most often, so the points read sadness with 2,
                ' then anxiety with 1.
                Assert.Equal({"sadness", "anxiety"}, points.Select(Function(p) p.AxisLabel))
                Assert.Equal({2.0, 1.0}, points.Select(Function(p) p.YValues(0)))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesLogIntoHtml()
        Using form = Open()
            Send(form, "I need a holiday")
            Assert.Equal("Chat exported to HTML file.", Send(form, "export chat"))
            Dim html = File.ReadAllText("chat_export.html")
            Dim log = File.ReadAllLines("conversation_log.txt")
            ' After "export chat" the log holds four lines, but the HTML contains only the first
            ' three, each followed by a newline. The export therefore runs after the user's
            ' "export chat" line is logged and before the reply is logged.
            Assert.Equal("<html><body><h2>Eliza Conversation Log</h2><pre>" & String.Join(Environment.NewLine, log.Take(3)) & Environment.NewLine & "</pre></body></html>", html)
        End Using
    End Sub

    <Fact>
    Public Sub SkippedCatchAllRecallsEmotionalPhraseFirst()
        Using form = Open()
            Send(form, "I have a dog")
            Send(form, "I feel lonely")
            Dim reply = Enumerable.Range(0, 60).Select(Function(i) Send(form, "Okay then")).First(Function(r) Not catchAll.Contains(r))
            Assert.Contains(reply, {"You once mentioned 'lonely'—does that still affect you?",
                "Earlier you talked about 'lonely'. Can we revisit that?", "I remember you said something about 'lonely'. How is that going?"})
        End Using
        ' Forty fresh windows each send "Okay then" once, with no stored phrase to recall.
        Dim firstReplies = Enumerable.Range(0, 40).Select(
            Function(i)
                Using form = Open()
                    Return Send(form, "Okay then")
                End Using
            End Function).ToList()
        ' NotSure must appear among those forty replies at least once, and every reply must be
        ' either a catch-all or NotSure.
        Assert.Contains(NotSure, firstReplies)
        Assert.All(firstReplies, Sub(r) Assert.Contains(r, catchAll.Append(NotSure)))
    End Sub
End Class
