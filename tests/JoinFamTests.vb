Option Explicit On
Imports System.IO
Imports System.Reflection
Imports JoinFam
Imports Xunit

''' <summary>
''' The tests begin behind the licence check: the form is created, not shown, gets the folders
''' Load gives after the check, and its handlers are called. A .ged is written as one string with
''' "|" between the lines.
''' </summary>
Public Class JoinFamTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, named with a fresh GUID, so
    ''' tests running side by side do not see each other's .ged, .log or ini files.
    ''' </summary>
    ReadOnly sDir As String = Path.Combine(Path.GetTempPath(), "jftest" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Only private instance members are found with these flags, so a public or Shared member of
    ''' the form would not be found and GetField or GetMethod would return Nothing.
    ''' </summary>
    Const BF As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so this constructor and Dispose wrap
    ''' every single test.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(sDir)
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes the written .ged, _jf.ged, _jf.log and ini files and
        ' the editor scripts in the folder.
        Directory.Delete(sDir, True)
    End Sub

    Private Function NewForm() As frmJoinFam
        Dim f As New frmJoinFam
        Dim sGedEdit As String = "", sLogEdit As String = "", sBaseDir As String = ""
        ' GetBaseSetting reads GedEdit= and LogEdit= from OFB_Base.ini in sDir. Without that file,
        ' both editors come back as "". Only EditButtons_StartConfiguredEditors writes the file.
        frmJoinFam.Base.GetBaseSetting(sDir, sDir, sGedEdit, sLogEdit, sBaseDir, 0)
        SetFld(f, "sAppDir", sDir)
        SetFld(f, "sIniDir", sDir)
        ' The ini path lies in the test folder, so WriteIniFile and TransIniData read and write
        ' only inside it.
        SetFld(f, "sIniFile", sDir & "\JoinFam.ini")
        SetFld(f, "sTxtGedEdit", sGedEdit)
        SetFld(f, "sTxtLogEdit", sLogEdit)
        Return f
    End Function
    Private Shared Sub SetFld(f As frmJoinFam, sName As String, o As Object)
        ' A misspelt or renamed field makes GetField return Nothing. SetValue then throws, so the
        ' test fails here and does not run on with a missing value.
        GetType(frmJoinFam).GetField(sName, BF).SetValue(f, o)
    End Sub
    ''' <summary>
    ''' A private field, or a control (a WithEvents property).
    ''' </summary>
    Private Shared Function Mbr(f As frmJoinFam, sName As String) As Object
        Dim fi As FieldInfo = GetType(frmJoinFam).GetField(sName, BF)
        ' A field is tried first and a property second. The result is Object, so calls such as
        ' .Text and .Enabled are late-bound, which works because Option Strict is not set to On.
        Return If(fi IsNot Nothing, fi.GetValue(f), GetType(frmJoinFam).GetProperty(sName, BF).GetValue(f))
    End Function
    Private Shared Sub Run(f As frmJoinFam, sName As String, ParamArray args() As Object)
        Dim m As MethodInfo = GetType(frmJoinFam).GetMethod(sName, BF)
        ' A name starting with "Cmd" is taken as a click handler: it gets (Nothing,
        ' EventArgs.Empty) and args are ignored. Any other method gets args as its parameters, as
        ' TransIniData does with the ini line. An exception thrown inside arrives wrapped in
        ' TargetInvocationException.
        m.Invoke(f, If(sName.StartsWith("Cmd"), New Object() {Nothing, EventArgs.Empty}, args))
    End Sub
    Private Function Ged(sName As String, sLines As String) As String
        Dim sFiNa As String = Path.Combine(sDir, sName)
        ' For example, "0 HEAD|0 TRLR" becomes "0 HEAD", CRLF, "0 TRLR", CRLF. Without an
        ' encoding, WriteAllText writes UTF-8 with no byte order mark, which matches the "1 CHAR
        ' UTF-8" lines.
        File.WriteAllText(sFiNa, sLines.Replace("|", vbCrLf) & vbCrLf)
        Return sFiNa
    End Function
    ''' <summary>
    ''' What CmdGedLade_Click does after the dialog.
    ''' </summary>
    Private Shared Sub Choose(f As frmJoinFam, sGed As String)
        Mbr(f, "txtGedDatei").Text = sGed
        SetFld(f, "sGedFiNaO", sGed)
        ' The text box and sGedFiNaO are set before GedFileInit. The tests then check that
        ' GedFileInit has set lblGedNeuFile and enabled cmdStart.
        Run(f, "GedFileInit")
    End Sub
    Private Shared Function Status(f As frmJoinFam) As String
        Return Mbr(f, "tssLabel").Text
    End Function
    ''' <summary>
    ''' Start on sGed; gives the lines of _jf.ged without the two NOTE lines, joined with "|".
    ''' </summary>
    Private Function StartJoin(f As frmJoinFam, sGed As String) As String
        Choose(f, sGed)
        Run(f, "CmdStart_Click")
        ' The output name is made by replacing ".ged" anywhere in the path. This helper therefore
        ' fits only paths where ".ged" appears just as the extension.
        Dim asOut As List(Of String) = File.ReadAllLines(sGed.Replace(".ged", "_jf.ged")).ToList
        ' After HEAD and CHAR, the join adds a NOTE and a CONT naming the source file. The NOTE's
        ' tail is not compared, and both lines are removed before the exact comparison.
        Assert.StartsWith("1 NOTE modifiziert durch ", asOut(2))
        Assert.Equal("2 CONT aus Ursprungsdatei """ & sGed & """", asOut(3))
        asOut.RemoveRange(2, 2)
        Return String.Join("|", asOut)
    End Function

    <Fact>
    Public Sub ChooseFile_ShowsNewNameAndEnablesStart()
        Dim f As frmJoinFam = NewForm()
        Choose(f, Ged("Ahnen.GED", "0 HEAD|0 TRLR"))
        ' The source has an upper-case ".GED", but the new name is lower-case, so the extension is
        ' matched regardless of case.
        Assert.Equal(Path.Combine(sDir, "ahnen_jf.ged"), Mbr(f, "lblGedNeuFile").Text)
        Assert.True(Mbr(f, "cmdStart").Enabled)
        ' A name without ".ged" in a folder named "*.ged" keeps the folder, and Start keeps the original.
        Directory.CreateDirectory(Path.Combine(sDir, "alt.ged"))
        ' This file has no extension and sits in a folder whose name ends in ".ged". The expected
        ' name adds _jf.ged to the file, not to the folder.
        Dim sGed As String = Ged(Path.Combine("alt.ged", "ahnen"), "0 HEAD|1 CHAR UTF-8|0 TRLR")
        Choose(f, sGed)
        Assert.Equal(Path.Combine(sDir, "alt.ged", "ahnen_jf.ged"), Mbr(f, "lblGedNeuFile").Text)
        Run(f, "CmdStart_Click")
        ' ReadAllText keeps the final CRLF, which appears here as the trailing "|". The original
        ' must come back line for line unchanged.
        Assert.Equal("0 HEAD|1 CHAR UTF-8|0 TRLR|", File.ReadAllText(sGed).Replace(vbCrLf, "|"))
        Assert.True(File.Exists(Path.Combine(sDir, "alt.ged", "ahnen_jf.log")))
    End Sub

    <Fact>
    Public Sub Start_JoinsMotherAndFatherFamily()
        Dim f As frmJoinFam = NewForm()
        Dim sGed As String = Ged("ahnen.ged", "0 HEAD|1 CHAR UTF-8|0 @I1@ INDI|1 NAME Hans /Müller/|1 FAMS @F1@|" &
            "0 @I2@ INDI|1 NAME Anna /Schmidt/|1 FAMS @F2@|0 @I3@ INDI|1 NAME Karl /Schmidt/|1 FAMC @F1@|1 FAMC @F2@|" &
            "0 @F1@ FAM|1 HUSB @I1@|1 CHIL @I3@|0 @F2@ FAM|1 WIFE @I2@|1 CHIL @I3@|0 TRLR")
        ' @I3@ has a father-only FAMC @F1@ and a mother-only FAMC @F2@. In the result, @F2@ is
        ' gone, Anna's FAMS points to @F1@, @I3@ keeps one FAMC, and @F1@ gains WIFE ahead of
        ' HUSB.
        Assert.Equal("0 HEAD|1 CHAR UTF-8|0 @I1@ INDI|1 NAME Hans /Müller/|1 FAMS @F1@|" &
            "0 @I2@ INDI|1 NAME Anna /Schmidt/|1 FAMS @F1@|0 @I3@ INDI|1 NAME Karl /Schmidt/|1 FAMC @F1@|" &
            "0 @F1@ FAM|1 WIFE @I2@|1 HUSB @I1@|1 CHIL @I3@|0 TRLR", StartJoin(f, sGed))
        Dim sLog As String = File.ReadAllText(Path.Combine(sDir, "ahnen_jf.log"))
        Assert.Contains("1: für INDI @I3@ die FAMC @F1@ + @F2@ verarbeitet.", sLog)
        Assert.Contains("1 von 1 FAM Datensätze verschmolzen", sLog)
    End Sub

    <Fact>
    Public Sub IniFile_RemembersChosenFile()
        Dim f As frmJoinFam = NewForm()
        Dim sGed As String = Ged("ahnen.ged", "0 HEAD|0 TRLR")
        Choose(f, sGed)
        Run(f, "WriteIniFile")
        Dim f2 As frmJoinFam = NewForm()
        ' The second form reads the first ini line from sIniFile, falling back to the same path,
        ' and must restore sGedFiNaO from it.
        Run(f2, "TransIniData", frmJoinFam.Base.Get1LineIniFile(Mbr(f2, "sIniFile"), sDir & "\JoinFam.ini", False))
        Assert.Equal(sGed, Mbr(f2, "sGedFiNaO"))
    End Sub

    <Fact>
    Public Sub EditButtons_StartConfiguredEditors()
        For Each s As String In {"gedit", "logedit"}
            ' Each editor is a shell script that appends its first argument to "<script>.txt".
            ' This shows which file each button opened, and needs sh and chmod on the machine.
            File.WriteAllText(Path.Combine(sDir, s), "#!/bin/sh" & vbLf & "echo ""$1"" >> ""$0.txt""" & vbLf)
            Process.Start("chmod", "+x " & Path.Combine(sDir, s)).WaitForExit()
        Next
        File.WriteAllText(Path.Combine(sDir, "OFB_Base.ini"), "GedEdit=" & Path.Combine(sDir, "gedit") & vbLf &
                          "LogEdit=" & Path.Combine(sDir, "logedit") & vbLf)
        Dim f As frmJoinFam = NewForm()
        ' The two FAMC name FAM records that are not in the file. StartJoin is only used here to
        ' create the _jf.ged and _jf.log files the buttons open.
        Dim sGed As String = Ged("ahnen.ged", "0 HEAD|1 CHAR UTF-8|0 @I1@ INDI|1 FAMC @F1@|1 FAMC @F2@|0 TRLR")
        StartJoin(f, sGed)
        Run(f, "CmdEditGed_Click")
        Run(f, "CmdEditGedN_Click")
        Run(f, "CmdEditLog_Click")
        Dim sGedTxt As String = Path.Combine(sDir, "gedit.txt"), sLogTxt As String = Path.Combine(sDir, "logedit.txt")
        Dim tEnd As Date = Now.AddSeconds(20)
        ' The editors run as separate processes and nothing waits for them. The loop polls for up
        ' to 20 seconds, until both scripts have written and gedit.txt holds a line from each ged
        ' button.
        While Now < tEnd AndAlso Not (File.Exists(sLogTxt) AndAlso File.Exists(sGedTxt) AndAlso File.ReadAllLines(sGedTxt).Length = 2)
            Threading.Thread.Sleep(100)
        End While
        ' The two appends can arrive in either order. Sorting by length puts the original path
        ' before its longer _jf twin.
        Assert.Equal({sGed, sGed.Replace(".ged", "_jf.ged")}, File.ReadAllLines(sGedTxt).OrderBy(Function(s) s.Length))
        Assert.Equal({sGed.Replace(".ged", "_jf.log")}, File.ReadAllLines(sLogTxt))
    End Sub

    <Fact>
    Public Sub Help_NamesMissingFileAndBuildShipsIt()
        Dim f As frmJoinFam = NewForm()
        Run(f, "CmdHilfe_Click")
        ' Help looks for JoinFam.pdf in sAppDir, which here is the test folder, so the status
        ' names the missing path there.
        Assert.Equal(" " & sDir & "\JoinFam.pdf nicht gefunden", Status(f))
        ' CodeBase is a file URI for the built assembly. Its LocalPath gives the build output
        ' folder, where the PDF must have been copied.
        Dim sExeDir As String = Path.GetDirectoryName(New Uri(GetType(frmJoinFam).Assembly.CodeBase).LocalPath)
        Assert.True(File.Exists(Path.Combine(sExeDir, "JoinFam.pdf")))
    End Sub

    <Fact>
    Public Sub Join_SecondChildKeptFamilyAndInvalidFamc()
        Dim f As frmJoinFam = NewForm()
        Dim sIn As String = "0 HEAD|1 CHAR UTF-8|" &
            "0 @I1@ INDI|1 FAMS @F1@|1 FAMS @F3@|0 @I2@ INDI|1 FAMS @F2@|1 FAMS @F4@|" &
            "0 @I3@ INDI|1 FAMC @F1@|1 FAMC @F2@|0 @I4@ INDI|1 FAMC @F3@|1 FAMC @F4@|" &
            "0 @I5@ INDI|1 FAMS @F5@|1 FAMS @F7@|0 @I6@ INDI|1 FAMS @F6@|1 FAMS @F7@|1 FAMS @F8@|" &
            "0 @I7@ INDI|1 FAMC @F5@|1 FAMC @F6@|0 @I8@ INDI|1 FAMC @F6@|" &
            "0 @I9@ INDI|1 NAME Eva /Wolf/|1 FAMC @F7@|1 FAMC @F8@|" &
            "0 @F1@ FAM|1 HUSB @I1@|1 CHIL @I3@|0 @F2@ FAM|1 WIFE @I2@|1 CHIL @I3@|" &
            "0 @F3@ FAM|1 HUSB @I1@|1 CHIL @I4@|0 @F4@ FAM|1 WIFE @I2@|1 CHIL @I4@|" &
            "0 @F5@ FAM|1 HUSB @I5@|1 CHIL @I7@|0 @F6@ FAM|1 WIFE @I6@|1 CHIL @I7@|1 CHIL @I8@|" &
            "0 @F7@ FAM|1 HUSB @I5@|1 WIFE @I6@|1 CHIL @I9@|0 @F8@ FAM|1 WIFE @I6@|1 CHIL @I9@|0 TRLR"
        ' The second child of @I1@ and @I2@ joins @F1@, and @F3@ and @F4@ are dropped; @F6@ keeps
        ' @I8@ and its mother gains FAMS @F5@; @I9@ with the two-parent @F7@ stays as it was.
        Assert.Equal("0 HEAD|1 CHAR UTF-8|" &
            "0 @I1@ INDI|1 FAMS @F1@|0 @I2@ INDI|1 FAMS @F1@|0 @I3@ INDI|1 FAMC @F1@|0 @I4@ INDI|1 FAMC @F1@|" &
            "0 @I5@ INDI|1 FAMS @F5@|1 FAMS @F7@|0 @I6@ INDI|1 FAMS @F6@|1 FAMS @F7@|1 FAMS @F8@|1 FAMS @F5@|" &
            "0 @I7@ INDI|1 FAMC @F5@|0 @I8@ INDI|1 FAMC @F6@|0 @I9@ INDI|1 NAME Eva /Wolf/|1 FAMC @F7@|1 FAMC @F8@|" &
            "0 @F1@ FAM|1 WIFE @I2@|1 HUSB @I1@|1 CHIL @I3@|1 CHIL @I4@|" &
            "0 @F5@ FAM|1 WIFE @I6@|1 HUSB @I5@|1 CHIL @I7@|0 @F6@ FAM|1 WIFE @I6@|1 CHIL @I8@|" &
            "0 @F7@ FAM|1 HUSB @I5@|1 WIFE @I6@|1 CHIL @I9@|0 @F8@ FAM|1 WIFE @I6@|1 CHIL @I9@|0 TRLR",
            StartJoin(f, Ged("regeln.ged", sIn)))
        Dim sLog As String = File.ReadAllText(Path.Combine(sDir, "regeln_jf.log"))
        ' "(wie #1)" refers back to log entry 1: @I4@ has the same father and mother as @I3@, so
        ' it joins the kept @F1@ instead of starting a merge of its own.
        Assert.Contains("2: INDI @I4@ in die FAM @F1@ (wie #1) aufgenommen.", sLog)
        Assert.Contains("3: für INDI @I7@ die FAMC @F5@ + @F6@ verarbeitet.", sLog)
        ' The expected number is the 1-based position of @I9@'s record in sIn, so it follows edits
        ' to the test data. The double space and the bracketed name must match exactly.
        Assert.Contains("Zei " & (Array.IndexOf(sIn.Split("|"c), "0 @I9@ INDI") + 1) &
                        ": ### Für @I9@ FAMC @F7@  ungültig ###.  [Eva /Wolf/]", sLog)
        ' Four people have two FAMC: @I3@, @I4@, @I7@ and @I9@. Of these, 3 were joined, and @I9@
        ' is the one left as it was.
        Assert.Contains("3 von 4 FAM Datensätze verschmolzen", sLog)
    End Sub

    ''' <summary>
    ''' Each case breaks the header in one way: "0 HEAD" is not the first line, or CHAR names a set
    ''' other than ASCII, ANSEL, ANSI or UTF-8.
    ''' </summary>
    <Theory>
    <InlineData("1 CHAR UTF-8|0 HEAD|0 TRLR", "1. Zeile der ged-Datei muß mit ""0 HEAD"" beginnen")>
    <InlineData("0 HEAD|1 CHAR UNICODE|0 TRLR", "Zeichensatz ist UNICODE. Nur ASCII, ANSEL, ANSI + UTF-8 verarbeitbar.")>
    Public Sub Start_RejectsHeader(sLines As String, sMsg As String)
        Dim f As frmJoinFam = NewForm()
        Choose(f, Ged("kopf.ged", sLines))
        Run(f, "CmdStart_Click")
        Assert.Equal(" " & sMsg, Status(f))
    End Sub

    <Fact>
    Public Sub Start_NoPersonWithTwoFamc()
        Dim f As frmJoinFam = NewForm()
        Choose(f, Ged("eins.ged", "0 HEAD|1 CHAR UTF-8|0 @I1@ INDI|1 FAMC @F1@|0 TRLR"))
        Run(f, "CmdStart_Click")
        ' This message starts with two spaces, not one. The log is still written and counts the
        ' single INDI.
        Assert.Equal("  keine Personen mit 2 FAMC gefunden", Status(f))
        Assert.Contains("Anzahl der INDI Datensätze: 1", File.ReadAllText(Path.Combine(sDir, "eins_jf.log")))
    End Sub

End Class
