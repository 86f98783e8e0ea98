Imports System.IO
Imports System.Reflection

''' <summary>
''' Starts the program as its start form does and plays the person in front of it: pumps the
''' message loop, answers message boxes, fills the input form. Needs a display and MONO_IOMAP=all.
''' </summary>
Public Class Program
    Public ReadOnly Main As FrmMain
    Public ReadOnly Root As String
    ''' <summary>Texts of the message boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_Answers As New Queue(Of DialogResult)
    Private ReadOnly m_Timer As New Timer With {.Interval = 30}

    Public Shared ReadOnly Property SysFolder() As String
        Get
            Return Path.Combine(Path.GetDirectoryName(GetType(FrmMain).Assembly.Location), "Ressourcen")
        End Get
    End Property

    ''' <summary>Starts the program on a new, empty data root holding the given projects.</summary>
    Public Sub New(ByVal ParamArray projects As String())
        Root = Path.Combine(Path.GetTempPath(), "galsatix" & Guid.NewGuid().ToString("N"))
        For Each p As String In projects
            Directory.CreateDirectory(Path.Combine(Root, p))
        Next
        File.WriteAllText(Path.Combine(SysFolder, "SYROOT.xml"), "<Var><RootFolder>" & Root & "</RootFolder></Var>")
        AddHandler m_Timer.Tick, AddressOf AnswerMessageBox
        m_Timer.Start()
        Main = New FrmMain()
        Main.Show()
        Pump(Function() Main.m_Projekt IsNot Nothing AndAlso Main.m_Projekt.Visible)
    End Sub

    Public Shared Sub Pump(ByVal until As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do While Not until() AndAlso watch.ElapsedMilliseconds < 10000
            Application.DoEvents()
        Loop
        Application.DoEvents()
    End Sub

    ''' <summary>The next message boxes are answered with these results, in order.</summary>
    Public Sub Answer(ByVal ParamArray results As DialogResult())
        For Each r As DialogResult In results
            m_Answers.Enqueue(r)
        Next
    End Sub

    Private Sub AnswerMessageBox(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(m_Answers.Count > 0, m_Answers.Dequeue(), DialogResult.OK)
                Return
            End If
        Next
    End Sub

    Public Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>Types a name into the shown input form and confirms it.</summary>
    Public Shared Sub Enter(ByVal name As String)
        Dim input As FrmInput = OpenForm(Of FrmInput)()
        input.txtInput.Text = name
        input.btnOK.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Opens project P1 (made by New) and a new drilling in it; returns its general data form.</summary>
    Public Function OpenNewDrilling(ByVal name As String) As FrmGenerals
        Main.m_Projekt.lstProjekt.SelectedItem = "P1"
        Main.m_Projekt.btnFrmNext.PerformClick()
        Dim drill As FrmDrill = OpenForm(Of FrmDrill)()
        drill.btnLocationAdd.PerformClick()
        Enter(name)
        drill.lstBohrung.SelectedItem = name
        drill.btnFrmNext.PerformClick()
        Return OpenForm(Of FrmGenerals)()
    End Function

    ''' <summary>Opens a look-up through its "?" button and takes the given entry.</summary>
    Public Shared Sub Pick(ByVal button As Button, ByVal entry As String)
        button.PerformClick()
        Dim search As FrmSearch = OpenForm(Of FrmSearch)()
        search.lstSearch.SelectedItem = entry
        search.btnAdd.PerformClick()
    End Sub

    Public Sub Quit()
        m_Timer.Stop()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
    End Sub
End Class
