' Reads a GEDCOM file the user picks and finds persons with exactly two FAMC links. Where both of
' those families have a single parent and the right shape, it folds them into one family with both
' parents, then writes the result as a new file beside the original, together with a log.
' CmdStart_Click drives a run in a fixed order. First ReadGedDataInitial, with ReadHeaderData,
' GetIndiRec and GetFamRec, loads every INDI and FAM record into parallel ArrayLists as '¤'-joined
' strings. Then JoinFamData edits those strings in place, and ReadWriteGedData copies the original
' while putting the edited records in through WriteIndiFam. The record lists, the candidate arrays
' sFamc2/iFamc2Indi and the open log writer oFiLog are form fields shared across these steps, and
' the last chosen path is kept as the single line of an ini file written on close and read on
' load.
Option Explicit On
Imports System.IO
Public Class frmJoinFam

    ''' <summary>
    ''' Shared instance whose methods this form calls for directory setup, the licence check, ini
    ''' and header reading, file opening and the InsDat text formatting used in messages and the
    ''' log.
    ''' </summary>
    Public Shared Base As New OFB_Base.OFB_Base

    ''' <summary>
    ''' Both constants are only passed on to Base.GetLizenz, together with the ini and program
    ''' directories.
    ''' </summary>
    Const TestLic As Boolean = True
    Const xDat As String = "999999"

    ''' <summary>
    ''' Shown in lblVersion and written into the log header.
    ''' </summary>
    Const PgmVers As String = "1.2.4"

    ''' <summary>
    ''' Starts as the full executable path; FrmJoinFam_Load cuts it to its directory and may replace
    ''' it with a directory given on the command line.
    ''' </summary>
    Dim sAppDir As String = Application.ExecutablePath
    ''' <summary>
    ''' FrmJoinFam_Load appends a subfolder, chosen by whether OFB.exe sits in the program
    ''' directory.
    ''' </summary>
    Dim sUsrDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

    Dim ProjectLngDir As String = ""
    Dim ProjectAppDir As String = ""

    Dim sBaseDir As String = "C:\"
    Dim sIniDir As String = ""
    ''' <summary>
    ''' Set in FrmJoinFam_Load from sIniDir and sIniFiNa; read there at start and rewritten by
    ''' WriteIniFile on close.
    ''' </summary>
    Dim sIniFile As String
    Dim boIniUsrDir As Boolean
    Dim sLngDir As String
    ''' <summary>
    ''' Language file list handed to Base.DefineDirs_Lng.
    ''' </summary>
    Dim sGedLng() As String = {"ged-de.lng"}
    ''' <summary>
    ''' Editor programs from Base.GetBaseSetting; when one is empty, EditFile or EditLogFile opens
    ''' the file through the shell instead.
    ''' </summary>
    Dim sTxtGedEdit As String
    Dim sTxtLogEdit As String

    ''' <summary>
    ''' Original input path; the output path below is derived from it by GedFileInit.
    ''' </summary>
    Dim sGedFiNaO As String
    Dim sGedFiNaN As String = ""
    Dim sFiLog As String
    ''' <summary>
    ''' Begins with a backslash so it can be appended directly to a directory path.
    ''' </summary>
    Dim ReadOnly sIniFiNa As String = "\JoinFam.ini"

    ''' <summary>
    ''' Selects UTF-8 instead of Encoding.Default for reading and writing in ReadWriteGedData; set
    ''' in ReadGedDataInitial and possibly switched on by ReadHeaderData.
    ''' </summary>
    Dim boUtf8RW As Boolean
    ''' <summary>
    ''' Line counters of the output (N) and input (O) files, used for progress text, INDI line
    ''' numbers and the final status.
    ''' </summary>
    Dim iCntGedN, iCntGedO As Int32

    ''' <summary>
    ''' Progress is reported and Application.DoEvents called once every this many lines read or
    ''' written.
    ''' </summary>
    Const iStep As Integer = 500

    ''' <summary>
    ''' Holds the lines of the record being read, starting with its level-0 line; iBuff is the
    ''' number of lines stored and iMaxBuf the last valid index.
    ''' </summary>
    Dim sBuff(0) As String
    Dim iBuff, iMaxBuf As Int16
    ''' <summary>
    ''' sFrst is the latest level-0 line and cRtyp the type of the record now in the buffer: H, I,
    ''' F, T or X.
    ''' </summary>
    Dim sFrst As String
    Dim cRtyp As Char

    ''' <summary>
    ''' boGedOk is cleared by ReadGedDataInitial on any failure; boGedErr is set by ReadHeaderData
    ''' when the header line is missing or the character set is rejected.
    ''' </summary>
    Dim boGedOk As Boolean
    Dim boGedErr As Boolean
    ''' <summary>
    ''' Character set code filled by Base.GetHeadData; ReadHeaderData presets it to 9, the value
    ''' that makes it reject the file.
    ''' </summary>
    Dim bCharset As Byte
    ''' <summary>
    ''' Shared scratch string: ReadGedDataInitial keeps the current line in it, and JoinFamData uses
    ''' it as the per-candidate error text, where non-empty means a message was shown.
    ''' </summary>
    Dim sTxt As String
    Dim oFiR As StreamReader
    Dim oFiW As StreamWriter
    Dim oFiLog As StreamWriter

    ''' <summary>
    ''' Parallel lists with one entry per FAM record in file order. aFamDat holds the '¤'-joined
    ''' lines and aChilCnt the CHIL count. aFamId, aHW1IdI and aHW1 hold the family id, the single
    ''' parent's id and 'H' or 'W' only for qualifying families, and empty strings for all others.
    ''' </summary>
    Dim aFamDat As New ArrayList()
    Dim aFamId As New ArrayList
    Dim aChilCnt As New ArrayList
    Dim aHW1IdI As New ArrayList
    Dim aHW1 As New ArrayList
    ''' <summary>
    ''' Statistics from GetFamRec: slot 0 counts qualifying single-parent families, slots 1 to 3
    ''' those with 1, 2 and more than 2 children.
    ''' </summary>
    Dim iAnzHWC(3) As Integer

    ''' <summary>
    ''' Parallel lists with one entry per INDI record: joined lines, id, bracketed name or empty
    ''' string, and the input line number of the record's first line.
    ''' </summary>
    Dim aIndiDat As New ArrayList
    Dim aIndiId As New ArrayList
    Dim aIndiName As New ArrayList
    Dim aIndiZei As New ArrayList


    ''' <summary>
    ''' Counts of INDI records by number of FAMC lines, with slot 3 taking three or more.
    ''' </summary>
    Dim iAnzFamc(4) As Integer

    ''' <summary>
    ''' Column n holds the two FAMC ids of the nth candidate; iFamc2Indi(n) is that person's index
    ''' into aIndiDat.
    ''' </summary>
    Dim sFamc2(1, 0) As String
    Dim iFamc2Indi(0) As Integer
    ''' <summary>
    ''' iFamc2 is the number of candidates stored so far; iFamc2Max is the last index the arrays can
    ''' hold before they grow by 200.
    ''' </summary>
    Dim iFamc2 As Integer
    Dim iFamc2Max As Integer

    Private Sub FrmJoinFam_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim sTxtT As String = ""
        Dim sTxtP As String = ""
        Dim sTxt As String = ""
        Base.GetProjectDirs(ProjectAppDir, ProjectLngDir)

        sAppDir = Path.GetDirectoryName(sAppDir)

        ' An argument ending in a backslash followed by a quote is taken as a program directory,
        ' stripped of spaces, quotes and backslashes at both ends; if that directory exists it
        ' replaces sAppDir.
        Dim asCommandLineArgs() As String = Base.GetCommandLineArgs()
        For i As Integer = 0 To asCommandLineArgs.Length - 1
            If asCommandLineArgs(i).EndsWith("\""") Then
                sTxtT = asCommandLineArgs(i).Trim(" "c).Trim("""".ToCharArray()).Trim("\"c)
            Else
                sTxtP += asCommandLineArgs(i)
            End If
        Next
        If Directory.Exists(sTxtT) = True Then
            sAppDir = sTxtT
        End If
        ' The user data folder gets the subfolder OFB when OFB.exe exists in the program
        ' directory, otherwise GedcomSerPro.
        sUsrDir &= IIf(File.Exists(sAppDir & "\OFB.exe"), "\OFB", "\GedcomSerPro")

        ' Fills sIniDir, sLngDir and boIniUsrDir by reference; sIniFile on the next line depends
        ' on sIniDir being set here.
        Base.DefineDirs_Lng(sAppDir, sUsrDir, ProjectAppDir, ProjectLngDir, sIniDir, sLngDir, boIniUsrDir, sGedLng, "g"c)
        sIniFile = sIniDir & sIniFiNa

        cmdGedLade.Focus()

        '--------------- Lizenz ------------------------------------
        Select Case Base.GetLizenz(sTxt, xDat, TestLic, New String() {sIniDir, sAppDir})
            ' Result 0 lets the program run and shows the licence text in the title, or "nicht
            ' lizenziert" when that text is empty; 1 and any other value show a message and end
            ' the process at once.
            Case 0
                Me.Text &= "  -  " & IIf(sTxt = "", "nicht lizenziert", sTxt)
            Case 1
                MessageBox.Show("Ausgabe wegen fehlender Lizenz nicht möglich", "Programm Nachricht",
                           MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            Case Else
                MessageBox.Show("Diese Version ist nicht mehr lauffähig." & vbNewLine &
                                "Bitte besorgen Sie sich eine neue Version", "Programm Nachricht",
                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
        End Select
        'Basis - Dateipfade
        Base.GetBaseSetting(sIniDir, sAppDir, sTxtGedEdit, sTxtLogEdit, sBaseDir, 0)
        'Version anzeigen
        lblVersion.Text = "Version: " & PgmVers

        ' The paths are cleared so that only a valid path from the ini file can enable Start.
        sGedFiNaO = ""
        sGedFiNaN = ""
        sFiLog = ""

        ' The ini's single line is the last used ged path; it is accepted only if the file still
        ' exists and ends in .ged, otherwise Start stays disabled until a file is loaded.
        TransIniData(Base.Get1LineIniFile(sIniFile, sAppDir & sIniFiNa, False))
        If File.Exists(sGedFiNaO) AndAlso (sGedFiNaO.ToLower.EndsWith(".ged")) Then
            txtGedDatei.Text = sGedFiNaO
            GedFileInit()
        Else
            cmdStart.Enabled = False
        End If
        ' The status line is cleared when a file was accepted and otherwise asks the user to load
        ' one.
        If cmdStart.Enabled Then
            WriteTss()
        Else
            WriteTss("Lade eine ged-Datei")
        End If
    End Sub

    ''' <summary>
    ''' An empty line leaves sGedFiNaO empty, which then fails the File.Exists test in
    ''' FrmJoinFam_Load.
    ''' </summary>
    Private Sub TransIniData(sTxt As String)
        If sTxt.Length > 0 Then
            sGedFiNaO = sTxt
        End If
    End Sub
    ''' <summary>
    ''' Overwrites the ini with the path in the text box as its only line, the counterpart of the
    ''' read in FrmJoinFam_Load; if the file cannot be opened, the error is shown and nothing is
    ''' saved.
    ''' </summary>
    Private Sub WriteIniFile()
        Dim oFiW As StreamWriter
        Try
            oFiW = New StreamWriter(sIniFile, False, System.Text.Encoding.Default)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Base.InsDat("Fehlernachricht in Modul [ %1 ] bei" & vbNewLine &
                                      """%2"":", "WriteIniFile", "New Streamwriter", "", "") & vbNewLine & ex.Message &
                                      vbNewLine & "Datei konnte nicht gespeichert werden.",
                                      "Info über Ausnahmefehler / Datei Fehler",
                                      MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        oFiW.WriteLine(txtGedDatei.Text)
        oFiW.Close()
    End Sub
    Private Sub CmdEditGed_Click(sender As Object, e As EventArgs) Handles cmdEditGed.Click
        EditFile(txtGedDatei.Text)
    End Sub
    Private Sub CmdEditGedN_Click(sender As Object, e As EventArgs) Handles cmdEditGedN.Click
        EditFile(lblGedNeuFile.Text)
    End Sub
    Private Sub CmdEditLog_Click(sender As Object, e As EventArgs) Handles cmdEditLog.Click
        EditLogFile(sFiLog)
    End Sub
    ''' <summary>
    ''' Quoting adds two characters, so the length test requires the path itself to be longer than
    ''' five characters. With a configured editor, the quoted path is passed as its argument;
    ''' otherwise Process.Start opens the quoted path with its associated program, and a failure
    ''' there is shown in a message box.
    ''' </summary>
    Private Sub EditLogFile(fina As String)

        If File.Exists(fina) Then
            Dim sTmp As String = """" & fina & """"
            If sTmp.Length > 7 Then
                If sTxtLogEdit.Length > 0 Then
                    Dim oPr As New System.Diagnostics.Process
                    oPr.StartInfo.FileName = sTxtLogEdit
                    oPr.StartInfo.Arguments = sTmp
                    oPr.Start()
                Else
                    Try
                        System.Diagnostics.Process.Start(sTmp)
                    Catch ex As Exception
                        MessageBox.Show(Base.InsDat("Fehlernachricht in Modul [ %1 ] bei" & vbNewLine &
                                        """%2"":", "EditLog", "Process.Start(" & sTmp & ")", "", "") &
                                        ex.Message,
                                        "Info über Ausnahmefehler / Datei Fehler",
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as EditLogFile, but with the ged editor setting; used for both the original and
    ''' the output file.
    ''' </summary>
    Private Sub EditFile(fina As String)

        If File.Exists(fina) Then
            Dim sTmp As String = """" & fina & """"
            If sTmp.Length > 7 Then
                If sTxtGedEdit.Length > 0 Then
                    Dim oPr As New System.Diagnostics.Process
                    oPr.StartInfo.FileName = sTxtGedEdit
                    oPr.StartInfo.Arguments = sTmp
                    oPr.Start()
                Else
                    Try
                        System.Diagnostics.Process.Start(sTmp)
                    Catch ex As Exception
                        MessageBox.Show(Base.InsDat("Fehlernachricht in Modul [ %1 ] bei" & vbNewLine &
                                        """%2"":", "EditGed", "Process.Start(" & sTmp & ")", "", "") &
                                        ex.Message,
                                        "Info über Ausnahmefehler / Datei Fehler",
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the current path before closing; End then stops the whole application.
    ''' </summary>
    Private Sub CmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        WriteIniFile()
        Me.Close()
        End
    End Sub
    ''' <summary>
    ''' The dialog starts at the current file, or at C:\ with no name; a cancelled dialog disables
    ''' Start even if a valid file was loaded before.
    ''' </summary>
    Private Sub CmdGedLade_Click(sender As Object, e As EventArgs) Handles cmdGedLade.Click
        If txtGedDatei.Text.Length > 0 Then
            fileLade.FileName = txtGedDatei.Text
            fileLade.InitialDirectory = Path.GetDirectoryName(txtGedDatei.Text)
        Else
            fileLade.InitialDirectory = "C:\"
            fileLade.FileName = ""
        End If
        fileLade.Filter = "Datendateien (*.ged)|*.ged"

        If fileLade.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtGedDatei.Text = fileLade.FileName
            sGedFiNaO = txtGedDatei.Text
            GedFileInit()
        Else
            WriteTss("! Aktion abgebrochen")
            cmdStart.Enabled = False
        End If
    End Sub
    Private Sub GedFileInit()
        ' The whole path is lowercased and the extension of the file name replaced, e.g.
        ' "D:\Data\Ahnen.GED" gives "d:\data\ahnen_jf.ged"; the log name follows the same rule with
        ' "_jf.log".
        sGedFiNaN = Path.ChangeExtension(sGedFiNaO.ToLower, Nothing) & "_jf.ged"
        lblGedNeuFile.Text = sGedFiNaN
        cmdStart.Enabled = True
        ' The Start state becomes whatever Base.CheckOutFolder_Ok returns for the input file's
        ' folder; the message text it receives has %1 as a placeholder.
        cmdStart.Enabled = Base.CheckOutFolder_Ok(sGedFiNaO, sAppDir, "In das Verzeichnis ""%1"" kann das Programm nicht schreiben." & vbNewLine &
                                                  "Verschieben Sie die ged-Datei in ein anderes Verzeichnis und starten neu !",
                                                  "Info über Ausnahmefehler / Datei Fehler")
    End Sub
    ''' <summary>
    ''' The help PDF in the ini directory is preferred over the one in the program directory.
    ''' </summary>
    Private Sub CmdHilfe_Click(sender As Object, e As EventArgs) Handles cmdHilfe.Click
        Dim sHlpA As String = "JoinFam.pdf"
        Dim sHlpF1 As String = sAppDir & "\" & sHlpA
        Dim sHlpF2 As String = sIniDir & "\" & sHlpA
        If File.Exists(sHlpF2) Then
            System.Diagnostics.Process.Start(sHlpF2)
        ElseIf File.Exists(sHlpF1) Then
            System.Diagnostics.Process.Start(sHlpF1)
        Else
            WriteTss("!" & sHlpF2 & " nicht gefunden")
        End If
    End Sub

    Private Sub CmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click

        ' boGedOk is set here because ReadGedDataInitial only clears it; Start stays off while
        ' DoEvents in reading and writing handles pending clicks.
        cmdStart.Enabled = False
        If IsGedThere() Then
            boGedOk = True
            ReadGedDataInitial()
            If boGedOk Then
                If iFamc2 > 0 Then
                    JoinFamData()
                    ReadWriteGedData(sGedFiNaN)
                Else
                    WriteTss("! keine Personen mit 2 FAMC gefunden")
                    oFiLog.Close()
                End If
            End If
        End If
        cmdStart.Enabled = True
    End Sub
    ''' <summary>
    ''' Works through the candidates in read order and merges, in memory only, pairs of
    ''' single-parent families into one family with both parents. Both FAMC ids of a candidate must
    ''' be among the qualifying families in aFamId, and at least one of them must have exactly one
    ''' child left. That one becomes iRec0 (index 0 is preferred when both qualify), and the other
    ''' becomes iRec1.
    ''' </summary>
    Private Sub JoinFamData()

        Dim ii, jj, iRec0, iRec1, iRec, iRecF, iRecTFam, iCntV As Integer
        iCntV = 0
        Dim iFlgF(1) As Integer
        Dim ir As Integer
        Dim sId, sHW1, sFamNew, sText As String
        Dim alId As New ArrayList
        Dim aiRec As New ArrayList
        Dim aiTfam As New ArrayList

        ' sTxt is reset per candidate and serves as its error flag: any message below sets it, and
        ' a set flag skips that candidate's count update and log line.
        For ii = 0 To iFamc2 - 1
            sTxt = ""
            sId = ""
            iFlgF(0) = aFamId.IndexOf(sFamc2(0, ii))
            iFlgF(1) = aFamId.IndexOf(sFamc2(1, ii))
            If (iFlgF(0) > -1) AndAlso (iFlgF(1) > -1) Then
                If aChilCnt(iFlgF(0)) = 1 OrElse aChilCnt(iFlgF(1)) = 1 Then
                    If aChilCnt(iFlgF(0)) = 1 Then
                        iRec0 = 0
                        iRec1 = 1
                    ElseIf aChilCnt(iFlgF(1)) = 1 Then
                        iRec0 = 1
                        iRec1 = 0
                    End If

                    ' The line to add names the other family's parent in the role opposite to this
                    ' family's parent: WIFE when this one is HUSB, otherwise HUSB.
                    If aHW1(iFlgF(iRec0)) = "H" Then
                        sHW1 = "¤1 WIFE "
                    Else
                        sHW1 = "¤1 HUSB "
                    End If

                    ' The key joins the two parent ids in string order so the same couple gives
                    ' the same key from either side. For example, parents @I5@ and @I12@ give
                    ' "@I12@@I5@", because "@I12@" sorts before "@I5@".
                    If aHW1IdI(iFlgF(iRec0)) > aHW1IdI(iFlgF(iRec1)) Then
                        sFamNew = aHW1IdI(iFlgF(iRec1)) & aHW1IdI(iFlgF(iRec0))
                    Else
                        sFamNew = aHW1IdI(iFlgF(iRec0)) & aHW1IdI(iFlgF(iRec1))
                    End If
                    ' A known key means an earlier candidate already made a couple family for
                    ' these parents; aiRec gives that family's index.
                    iRecTFam = alId.IndexOf(sFamNew)
                    If iRecTFam > -1 Then
                        iRecF = aiRec(iRecTFam)
                        ' The child is added to the couple family, and its CHIL line is removed
                        ' from both single-parent families.
                        aFamDat(iRecF) = aFamDat(iRecF).ToString & "¤1 CHIL " & aIndiId(iFamc2Indi(ii))
                        sText = aFamDat(iFlgF(iRec1)).ToString
                        aFamDat(iFlgF(iRec1)) = sText.Replace("¤1 CHIL " & aIndiId(iFamc2Indi(ii)), "")
                        sText = aFamDat(iFlgF(iRec0)).ToString
                        aFamDat(iFlgF(iRec0)) = sText.Replace("¤1 CHIL " & aIndiId(iFamc2Indi(ii)), "")

                        iRec = aIndiId.IndexOf(aIndiId(iFamc2Indi(ii)))
                        If iRec > -1 Then
                            ' The couple family's id comes from its first line, the text before
                            ' the first '¤1'; for example, "0 @F3@ FAM" gives "@F3@".
                            sId = GetId(aFamDat(iRecF).ToString.Substring(0, aFamDat(iRecF).ToString.IndexOf("¤1")))
                            ' In the child's record, the FAMC to the iRec0 family is pointed at
                            ' the couple family and the FAMC to the iRec1 family is dropped.
                            aIndiDat(iRec) = aIndiDat(iRec).ToString.Replace("¤1 FAMC " & sFamc2(iRec0, ii), "¤1 FAMC " & sId)
                            aIndiDat(iRec) = aIndiDat(iRec).ToString.Replace("¤1 FAMC " & sFamc2(iRec1, ii), "")
                        Else
                            sTxt = "Fehler beim Ändern 1. + streichen 2. FAMC Zeile in INDIchil:" & vbNewLine &
                                 "Suchen von INDI " & aIndiId(iFamc2Indi(ii)) & " für 1 FAMC " & sFamc2(iRec1, ii)
                            MessageBox.Show(sTxt, "Info",
                                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                        ' A family with one child left loses that child here, so its parent's FAMS
                        ' link to it is removed; a missing link or a missing parent record is
                        ' reported instead.
                        For jj = 0 To 1
                            If aChilCnt(iFlgF(jj)) = 1 Then
                                ir = aIndiId.IndexOf(aHW1IdI(iFlgF(jj)))
                                If ir > -1 Then
                                    sText = "¤1 FAMS " & sFamc2(jj, ii)
                                    If aIndiDat(ir).ToString.IndexOf(sText) > -1 Then
                                        aIndiDat(ir) = aIndiDat(ir).ToString.Replace(sText, "")
                                    Else
                                        sTxt = "Fehler beim Streichen der FAMS Zeile für HUSB/WIFE:" & vbNewLine &
                                         "Suchen von FAMS " & sFamc2(jj, ii) & " in INDI " & aHW1IdI(iFlgF(jj))
                                        MessageBox.Show(sTxt, "Info",
                                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End If
                                Else
                                    sTxt = "Fehler beim Streichen der FAMS Zeile für HUSB/WIFE:" & vbNewLine &
                                     "Suchen von INDI " & aHW1IdI(iFlgF(jj)) & " für 1 FAMS " & sFamc2(jj, ii)
                                    MessageBox.Show(sTxt, "Info",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If
                            End If
                        Next

                        ' Each count is lowered by one. A family that drops below one child is
                        ' blanked, so WriteIndiFam skips it and later IndexOf lookups no longer
                        ' find its id.
                        If sTxt = "" Then
                            For jj = 0 To 1
                                aChilCnt(iFlgF(jj)) = aChilCnt(iFlgF(jj)) - 1
                                If aChilCnt(iFlgF(jj)) < 1 Then
                                    aHW1IdI(iFlgF(jj)) = "###"
                                    aHW1(iFlgF(jj)) = "#"
                                    aFamDat(iFlgF(jj)) = ""
                                    aFamId(iFlgF(jj)) = ""
                                End If
                            Next
                            iCntV += 1
                            ' aiTfam gives the 1-based number of the candidate that created the
                            ' couple family.
                            oFiLog.WriteLine(iCntV & ": INDI " & aIndiId(iFamc2Indi(ii)) & " in die FAM " & sId & " (wie #" & aiTfam(iRecTFam) & ") aufgenommen.")
                        End If
                    Else
                        ' First time for this couple: the iRec0 family becomes the couple family
                        ' and is remembered under the key, together with the candidate number for
                        ' later log lines.
                        alId.Add(sFamNew)
                        aiRec.Add(iFlgF(iRec0))
                        aiTfam.Add(ii + 1)
                        sText = aFamDat(iFlgF(iRec0)).ToString
                        ' sHW1 starts with '¤', so inserting it at the first separator puts the
                        ' new parent line right after the header. For example, "0 @F3@ FAM¤1 HUSB
                        ' @I1@¤1 CHIL @I9@" becomes "0 @F3@ FAM¤1 WIFE @I2@¤1 HUSB @I1@¤1 CHIL
                        ' @I9@".
                        aFamDat(iFlgF(iRec0)) = sText.Insert(sText.IndexOf("¤"), sHW1 & aHW1IdI(iFlgF(iRec1)))
                        sText = aFamDat(iFlgF(iRec1)).ToString
                        ' The child leaves the iRec1 family in both directions: its CHIL line
                        ' there and its FAMC line to it are removed, while its FAMC to iRec0 stays
                        ' as it is.
                        aFamDat(iFlgF(iRec1)) = sText.Replace("¤1 CHIL " & aIndiId(iFamc2Indi(ii)), "")
                        iRec = aIndiId.IndexOf(aIndiId(iFamc2Indi(ii)))
                        If iRec > -1 Then
                            aIndiDat(iRec) = aIndiDat(iRec).ToString.Replace("¤1 FAMC " & sFamc2(iRec1, ii), "")
                        Else
                            sTxt = "Fehler beim Streichen FAMC Zeile:" & vbNewLine &
                                   "Suchen von INDI " & aIndiId(iFamc2Indi(ii)) & " für 1 FAMC " & sFamc2(iRec1, ii)
                            MessageBox.Show(sTxt, "Info",
                                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                        ' The iRec1 parent now also belongs to the couple family. With more than
                        ' one child left in iRec1, a FAMS to iRec0 is appended; otherwise the old
                        ' family id in the parent's record is replaced by the iRec0 id.
                        ir = aIndiId.IndexOf(aHW1IdI(iFlgF(iRec1)))
                        If ir > -1 Then
                            If aChilCnt(iFlgF(iRec1)) > 1 Then
                                aIndiDat(ir) = aIndiDat(ir).ToString & "¤1 FAMS " & sFamc2(iRec0, ii)
                            Else
                                If aIndiDat(ir).ToString.IndexOf("¤1 FAMS " & sFamc2(iRec1, ii)) > -1 Then
                                    aIndiDat(ir) = aIndiDat(ir).ToString.Replace(sFamc2(iRec1, ii), sFamc2(iRec0, ii))
                                Else
                                    sTxt = "Fehler beim Ändern der FAMS Zeile für HUSB/WIFE:" & vbNewLine &
                                     "Suchen von FAMS " & sFamc2(iRec1, ii) & " in INDI " & aHW1IdI(iFlgF(iRec1))
                                    MessageBox.Show(sTxt, "Info",
                                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If
                            End If
                        Else
                            sTxt = "Fehler beim Ändern der FAMS Zeile für HUSB/WIFE:" & vbNewLine &
                               "Suchen von INDI " & aHW1IdI(iFlgF(iRec1)) & " für 1 FAMS " & sFamc2(iRec1, ii)
                            MessageBox.Show(sTxt, "Info",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                        ' Only the iRec1 count is lowered; the iRec0 family keeps its child and
                        ' stays as the couple family.
                        If sTxt = "" Then
                            aChilCnt(iFlgF(iRec1)) = aChilCnt(iFlgF(iRec1)) - 1
                            If aChilCnt(iFlgF(iRec1)) < 1 Then
                                aHW1IdI(iFlgF(iRec1)) = "###"
                                aHW1(iFlgF(iRec1)) = "#"
                                aFamDat(iFlgF(iRec1)) = ""
                                aFamId(iFlgF(iRec1)) = ""
                            End If
                            iCntV += 1
                            oFiLog.WriteLine(iCntV & ": für INDI " & aIndiId(iFamc2Indi(ii)) & " die FAMC " & sFamc2(iRec0, ii) & " + " & sFamc2(iRec1, ii) & " verarbeitet.")
                        End If
                    End If
                ElseIf aChilCnt(iFlgF(0)) > 1 AndAlso aChilCnt(iFlgF(1)) > 1 Then
                    ' Reached when neither family has exactly one child; both having more than one
                    ' is reported apart from the remaining case.
                    sTxt = "Fehler bei " & aIndiId(iFamc2Indi(ii)) & vbNewLine &
                           "beide FAM mit >1 verbliebene Kinder"
                    MessageBox.Show(sTxt, "Info",
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    sTxt = "Fehler bei " & aIndiId(iFamc2Indi(ii)) & vbNewLine &
                           "min 1 der FAM ohne verbliebene Kinder"
                    MessageBox.Show(sTxt, "Info",
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                ' One or both FAMC ids are not among the qualifying families; the candidate is
                ' only logged, with its input line, the ids not found and its name.
                oFiLog.WriteLine("Zei " & aIndiZei(iFamc2Indi(ii)) & ": ### Für " &
                                 aIndiId(iFamc2Indi(ii)) & " FAMC " &
                                 IIf(iFlgF(0) < 0, sFamc2(0, ii), "") & " " &
                                 IIf(iFlgF(1) < 0, sFamc2(1, ii), "") & " ungültig ###." & aIndiName(iFamc2Indi(ii)))
            End If
        Next

        ' The summary line is written only when at least one merge step completed without an error
        ' message.
        If iCntV > 0 Then
            oFiLog.WriteLine(iCntV & " von " & iFamc2 & " FAM Datensätze verschmolzen")
        End If

    End Sub
    ''' <summary>
    ''' Reads the original into the INDI and FAM lists and collects persons with two FAMC lines; the
    ''' log opened here stays open through JoinFamData and is closed at the end of ReadWriteGedData,
    ''' or in CmdStart_Click when no candidate was found.
    ''' </summary>
    Private Sub ReadGedDataInitial()

        ' The output file is first created as a copy of the original; ReadWriteGedData later
        ' overwrites it.
        If File.Exists(sGedFiNaN) Then
            File.Delete(sGedFiNaN)
        End If
        File.Copy(sGedFiNaO, sGedFiNaN)
        ' boUtf8RW must be set before ReadHeaderData, which may switch it on.
        boUtf8RW = Base.CheckAndConvert2Utf8N(sGedFiNaO, False)

        ReadHeaderData()
        If boGedErr Then
            boGedOk = False
            Return
        End If

        WriteTss()

        ' All lists and counters are reset so that repeated runs in one session start empty.
        aFamDat.Clear()
        aFamId.Clear()
        aChilCnt.Clear()
        aHW1IdI.Clear()
        aHW1.Clear()

        aIndiDat.Clear()
        aIndiId.Clear()
        aIndiName.Clear()
        aIndiZei.Clear()

        ' The candidate arrays start with room for indices 0 to 200 and grow in GetIndiRec.
        iFamc2 = 0
        iFamc2Max = 200
        ReDim sFamc2(1, iFamc2Max)
        ReDim iFamc2Indi(iFamc2Max)

        For j As Integer = 0 To 4
            iAnzFamc(j) = 0
        Next
        For j As Integer = 0 To 3
            iAnzHWC(j) = 0
        Next
        ' The log path follows the output name rule, e.g. "D:\Data\Ahnen.GED" gives
        ' "d:\data\ahnen_jf.log", and any older log is replaced.
        sFiLog = Path.ChangeExtension(sGedFiNaO.ToLower, Nothing) & "_jf.log"
        If File.Exists(sFiLog) Then File.Delete(sFiLog)
        oFiLog = New StreamWriter(sFiLog, False, System.Text.Encoding.UTF8)
        oFiLog.WriteLine(Base.InsDat("Erstellt am %1", Now(), "", "", ""))
        oFiLog.WriteLine(Base.InsDat("Basis: ""%1"" vom: %2", sGedFiNaO, File.GetLastWriteTime(sGedFiNaO), "", ""))
        oFiLog.WriteLine("JoinFam-Version: " & PgmVers)
        oFiLog.WriteLine(Now() & ": Start lesen der ged-Datei")

        ' After trimming, the first line must start with "0 HEAD"; it seeds the buffer as a header
        ' record, which is never stored.
        oFiR = Base.FileOpen4Read(sGedFiNaO, True)
        iMaxBuf = 50
        ReDim sBuff(iMaxBuf)
        sTxt = oFiR.ReadLine
        If IsNothing(sTxt) Then
            WriteTss("! keine Daten in ged-Datei gefunden")
            oFiR.Close()
            oFiLog.Close()
            boGedOk = False
            Return
        End If
        sTxt = sTxt.TrimStart
        iCntGedO = 1
        If sTxt.StartsWith("0 HEAD") Then
            cRtyp = "H"
            sFrst = sTxt
            sBuff(0) = sFrst
            iBuff = 1
        Else
            WriteTss("Fehler in ged-Datei")
            oFiR.Close()
            oFiLog.Close()
            boGedOk = False
            Return
        End If

        ' A record is stored only when the next level-0 line arrives: that line first dispatches
        ' the buffered INDI or FAM to its reader, then FindRtyp restarts the buffer with it. The
        ' record still buffered at the end of the file, normally 0 TRLR, is therefore never
        ' dispatched.
        sTxt = oFiR.ReadLine
        While IsNothing(sTxt) = False
            sTxt = sTxt.TrimStart
            iCntGedO += 1
            If iCntGedO Mod iStep = 0 Then
                WriteTss(" Zeilen gelesen - " & iCntGedO & " - INDI/FAM")
                Application.DoEvents()
            End If

            If sTxt.StartsWith("0") Then
                sFrst = sTxt
                Select Case cRtyp
                    Case "F"
                        GetFamRec()
                    Case "I"
                        GetIndiRec()
                End Select
                cRtyp = FindRtyp()
            Else
                ' The buffer grows by 30 before index iBuff could pass iMaxBuf; blank lines are
                ' not stored.
                If iBuff >= iMaxBuf Then
                    iMaxBuf += 30
                    ReDim Preserve sBuff(iMaxBuf)
                End If
                If sTxt <> "" Then
                    sBuff(iBuff) = sTxt
                    iBuff += 1
                End If
            End If
            sTxt = oFiR.ReadLine
        End While
        oFiR.Close()

        ' The arrays are cut to exactly iFamc2 entries, keeping one slot when there are none.
        ReDim Preserve sFamc2(1, System.Math.Max(0, iFamc2 - 1))
        ReDim Preserve iFamc2Indi(System.Math.Max(0, iFamc2 - 1))

        oFiLog.WriteLine(Now() & ": Abschluss lesen der ged-Datei - INDI + FAM")
        oFiLog.WriteLine("Anzahl der INDI Datensätze: " & aIndiDat.Count)
        oFiLog.WriteLine(" von diesen")
        If iAnzFamc(0) > 0 Then oFiLog.WriteLine("  0x FAMC: " & iAnzFamc(0))
        If iAnzFamc(1) > 0 Then oFiLog.WriteLine("  1x FAMC: " & iAnzFamc(1))
        If iAnzFamc(2) > 0 Then oFiLog.WriteLine("  2x FAMC: " & iAnzFamc(2))
        If iAnzFamc(3) > 0 Then oFiLog.WriteLine(" >2x FAMC: " & iAnzFamc(3))
        oFiLog.WriteLine("Anzahl der FAM Datensätze: " & aFamDat.Count)
        If iAnzHWC(0) > 0 Then oFiLog.WriteLine(" von diesen mit 1 Elternteil: " & iAnzHWC(0))
        oFiLog.WriteLine("  von diesen")
        If iAnzHWC(1) > 0 Then oFiLog.WriteLine("   1x CHIL: " & iAnzHWC(1))
        If iAnzHWC(2) > 0 Then oFiLog.WriteLine("   2x CHIL: " & iAnzHWC(2))
        If iAnzHWC(3) > 0 Then oFiLog.WriteLine("  >2x CHIL: " & iAnzHWC(3))

    End Sub
    ''' <summary>
    ''' Checks the first line with the default encoding, then lets Base.GetHeadData report the
    ''' character set. Code 3 is stored as 1; the preset 9 sets boGedErr and stops the run; and 0
    ''' forces UTF-8 reading and writing.
    ''' </summary>
    Private Sub ReadHeaderData()
        Dim oFiR As StreamReader
        Dim sTxt, sCharSet As String
        sTxt = ""
        boGedErr = False
        sCharSet = ""
        bCharset = 9

        oFiR = New StreamReader(sGedFiNaO, System.Text.Encoding.Default)
        sTxt = oFiR.ReadLine
        If IsNothing(sTxt) Then
            boGedErr = True
        Else
            If Not sTxt.StartsWith("0 HEAD") Then
                boGedErr = True
            End If
        End If
        If boGedErr Then
            WriteTss("1. Zeile der ged-Datei muß mit ""0 HEAD"" beginnen")
            oFiR.Close()
            Return
        End If
        oFiR.Close()

        Base.GetHeadData(sGedFiNaO, bCharset, sTxt, sCharSet)
        If bCharset = 3 Then
            bCharset = 1
        ElseIf bCharset = 9 Then
            WriteTss("Zeichensatz ist " & sTxt & ". Nur ASCII, ANSEL, ANSI + UTF-8 verarbeitbar.")
            boGedErr = True
            Me.Refresh()
            Return
        ElseIf bCharset = 0 AndAlso boUtf8RW = False Then
            boUtf8RW = True
        End If
    End Sub
    ''' <summary>
    ''' Stores the buffered INDI record as its lines joined by '¤' without a trailing separator, so
    ''' each line after the first can be found as '¤' plus its text, which is how JoinFamData
    ''' locates FAMC and FAMS lines.
    ''' </summary>
    Private Sub GetIndiRec()
        Dim sBuffI As String = ""
        Dim ii As Integer
        Dim aFamc As New ArrayList
        Dim iCntFamc As Integer = 0

        For ii = 0 To iBuff - 1
            If sBuff(ii).StartsWith("1 FAMC") Then
                aFamc.Add(GetId(sBuff(ii)))
                iCntFamc += 1
            End If
            sBuffI &= (sBuff(ii) & "¤")
        Next
        aIndiDat.Add(sBuffI.TrimEnd("¤"))

        sBuffI = ""
        For ii = 1 To Math.Min(5, iBuff - 1)
            If sBuff(ii).StartsWith("1 NAME ") Then
                sBuffI = "  [" & sBuff(ii).Substring(7) & "]"
                Exit For
            End If
        Next
        aIndiName.Add(sBuffI)
        aIndiZei.Add(iCntGedO - iBuff)
        ' The id is cut from the header, e.g. "0 @I7@ INDI" gives "@I7@".
        aIndiId.Add(sBuff(0).Substring(0, sBuff(0).LastIndexOf(" INDI")).Substring(2))

        ' Three or more FAMC lines share slot 3.
        iAnzFamc(Math.Min(3, iCntFamc)) += 1

        ' Only persons with exactly two FAMC lines become candidates.
        If iCntFamc = 2 Then
            If iFamc2 >= iFamc2Max Then
                iFamc2Max += 200
                ReDim Preserve sFamc2(1, iFamc2Max)
                ReDim Preserve iFamc2Indi(iFamc2Max)
            End If
            iFamc2Indi(iFamc2) = aIndiDat.Count - 1
            sFamc2(0, iFamc2) = aFamc(0)
            sFamc2(1, iFamc2) = aFamc(1)
            iFamc2 += 1
        End If
    End Sub
    ''' <summary>
    ''' Stores every FAM record, but marks it as qualifying only when it has exactly one HUSB or
    ''' WIFE, at least one CHIL and no other lines. A qualifying family gets an id, a parent id and
    ''' a role, which is the third character of the parent line, 'H' or 'W'. Other families get an
    ''' empty id, so an IndexOf on a non-empty id never finds them.
    ''' </summary>
    Private Sub GetFamRec()
        Dim sBuftFam As String = ""
        Dim ii, iCntC, iCntHW As Integer
        iCntC = 0
        iCntHW = 0
        Dim c As Char = " "
        Dim sId As String = ""
        For ii = 0 To iBuff - 1
            If sBuff(ii).StartsWith("1 CHIL") Then
                iCntC += 1
            End If
            If sBuff(ii).StartsWith("1 HUSB") OrElse
               sBuff(ii).StartsWith("1 WIFE") Then
                iCntHW += 1
                c = sBuff(ii).Substring(2, 1)
                sId = GetId(sBuff(ii))
            End If
            sBuftFam &= sBuff(ii) & "¤"
        Next

        aFamDat.Add(sBuftFam.TrimEnd("¤"))
        aChilCnt.Add(iCntC)
        ' For example, a header, one WIFE and two CHIL lines give 2 + 1 + 1 = 4 = iBuff, so the
        ' family qualifies; a MARR line would make iBuff 5.
        If iCntHW = 1 AndAlso iCntC > 0 AndAlso iCntC + iCntHW + 1 = iBuff Then
            iAnzHWC(0) += 1
            If iCntC > 0 Then
                If iCntC > 2 Then
                    iAnzHWC(3) += 1
                Else
                    iAnzHWC(iCntC) += 1
                End If
            End If
            aFamId.Add(sBuff(0).Substring(0, sBuff(0).LastIndexOf(" FAM")).Substring(2))
            aHW1IdI.Add(sId)
            aHW1.Add(c)
        Else
            aFamId.Add("")
            aHW1IdI.Add("")
            aHW1.Add("")
        End If

    End Sub
    Public Function GetId(ByVal sTxt As String) As String
        Dim ii, jj As Integer
        ii = sTxt.IndexOf("@")
        jj = sTxt.LastIndexOf("@")
        If (ii > -1) AndAlso (ii < jj) Then
            Return sTxt.Substring(ii, 1 + jj - ii)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Copies the original line by line into the output, with the encoding chosen by boUtf8RW,
    ''' dropping blank lines. At the first INDI or FAM header, all edited INDI records and then all
    ''' FAM records are written in one block, and every original INDI and FAM record is skipped. So
    ''' input ordered INDI, FAM, SOUR, INDI comes out as all INDI, then all FAM, then SOUR.
    ''' </summary>
    Private Sub ReadWriteGedData(sFiNaOut As String)
        Dim sTxt As String
        Dim c As Char
        Dim boIndiFamToWrite As Boolean = True

        If boUtf8RW Then
            oFiR = New StreamReader(sGedFiNaO, System.Text.Encoding.UTF8)
            oFiW = New StreamWriter(sFiNaOut, False, System.Text.Encoding.UTF8)
        Else
            oFiR = New StreamReader(sGedFiNaO, System.Text.Encoding.Default)
            oFiW = New StreamWriter(sFiNaOut, False, System.Text.Encoding.Default)
        End If

        iCntGedN = 0
        sTxt = oFiR.ReadLine.TrimStart
        c = "H"
        GedAus(sTxt)
        sTxt = oFiR.ReadLine
        iCntGedO = 1

        While IsNothing(sTxt) = False
            sTxt = sTxt.TrimStart
            iCntGedO += 1
            If sTxt.Length > 0 Then
                If sTxt.StartsWith("0") Then
                    ' c is still 'H' only at the first level-0 line after the header, so the note
                    ' and its CONT line become the last lines of HEAD.
                    If c = "H" Then
                        GedAus("1 NOTE modifiziert durch """ & Text & """ " & DateTime.Now.ToString("d"))
                        GedAus("2 CONT aus Ursprungsdatei """ & txtGedDatei.Text & """")
                    End If

                    If sTxt Like "0 @*@ INDI*" Then
                        c = "I"
                        If boIndiFamToWrite Then
                            WriteIndiFam()
                            boIndiFamToWrite = False
                        End If
                    ElseIf sTxt Like "0 @*@ FAM*" Then
                        c = "F"
                        If boIndiFamToWrite Then
                            WriteIndiFam()
                            boIndiFamToWrite = False
                        End If
                    Else
                        c = "X"
                        GedAus(sTxt)
                    End If
                Else
                    ' Sub-lines of INDI and FAM records are dropped because their edited versions
                    ' were already written by WriteIndiFam.
                    Select Case c
                        Case "I", "F"
                        Case Else
                            GedAus(sTxt)
                    End Select
                End If
            End If
            sTxt = oFiR.ReadLine
        End While
        WriteTss(Base.InsDat(" %1 Zeilen gelesen und %2 neu geschrieben", iCntGedO, iCntGedN, "", ""))
        oFiLog.WriteLine(Now() & ": Abschluss schreiben der neuen ged-Datei")
        oFiLog.WriteLine(" " & sGedFiNaN)
        oFiR.Close()
        oFiW.Close()
        oFiLog.Close()
    End Sub
    ''' <summary>
    ''' Every output line passes through here, so iCntGedN stays equal to the number of lines
    ''' written.
    ''' </summary>
    Private Sub GedAus(sTxt As String)
        oFiW.WriteLine(sTxt)
        iCntGedN += 1
        If iCntGedN Mod iStep = 0 Then
            WriteTss(" Zeilen geschrieben - " & iCntGedN & " - JoinFam")
            Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Blanked records are skipped; each of the others has trailing separators trimmed and is split
    ''' back into lines at '¤', INDI records first, then FAM records.
    ''' </summary>
    Private Sub WriteIndiFam()
        Dim ii, jj As Int32
        Dim aAllB() As String
        If aIndiDat.Count > 0 Then
            For ii = 0 To aIndiDat.Count - 1
                If aIndiDat(ii) <> "" Then
                    aAllB = aIndiDat(ii).ToString.TrimEnd("¤").Split("¤")

                    For jj = 0 To aAllB.Length - 1
                        GedAus(aAllB(jj))
                    Next
                End If
            Next
        End If
        If aFamDat.Count > 0 Then
            For ii = 0 To aFamDat.Count - 1
                If aFamDat(ii) <> "" Then
                    aAllB = aFamDat(ii).ToString.TrimEnd("¤").Split("¤")

                    For jj = 0 To aAllB.Length - 1
                        GedAus(aAllB(jj))
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Restarts the buffer with the new level-0 line and classifies it. INDI is tested before FAM,
    ''' and anything not INDI, FAM or TRLR becomes 'X', which ReadGedDataInitial does not store.
    ''' </summary>
    Private Function FindRtyp() As Char
        Dim cRec As Char
        sBuff(0) = sFrst
        iBuff = 1
        If sFrst Like "0 @*@ INDI*" Then
            cRec = "I"
        ElseIf sFrst Like "0 @*@ FAM*" Then
            cRec = "F"
        ElseIf sFrst.StartsWith("0 TRLR") Then
            cRec = "T"
        Else
            cRec = "X"
        End If
        FindRtyp = cRec
    End Function
    ''' <summary>
    ''' Checks the path in the text box, not sGedFiNaO, and puts up a red status message when the
    ''' file is missing.
    ''' </summary>
    Private Function IsGedThere() As Boolean

        If txtGedDatei.Text.Length > 0 Then
            IsGedThere = File.Exists(txtGedDatei.Text)
        Else
            IsGedThere = False
        End If

        If Not IsGedThere Then
            WriteTss(Base.InsDat("!%1-Datei nicht gefunden - bitte korrigieren !!", "ged", "", "", ""))
        End If

    End Function
    Sub LogWrite(ByVal i As Integer, ByVal xref As String, ByVal n As String, ByVal rec As String, Optional ByVal c As String = "-")
        Dim s As String = " " & c & "> "
        n = IIf(n.Length = 0, "", s & n) &
             IIf(i = 0 AndAlso rec.Length = 0, "", s)
        oFiLog.WriteLine(i & ": " & xref & n & rec)
    End Sub
    ''' <summary>
    ''' Resets both status labels, then reads the first character of the text as a code: '!' shows
    ''' red and '?' the highlight colour in tssLabel, while '|' shows red and '$' the highlight
    ''' colour in tssLabelB, which then replaces tssLabel. Other text is shown plainly, and an empty
    ''' call just clears the status.
    ''' </summary>
    Private Sub WriteTss(Optional ByVal sTxt As String = "")
        tssLabel.Visible = True
        tssLabelB.Visible = False
        tssLabel.Text = ""
        tssLabel.ForeColor = SystemColors.ControlText
        tssLabelB.Text = ""
        tssLabelB.ForeColor = SystemColors.ControlText
        If sTxt.Length > 0 Then
            If sTxt.StartsWith("!") Then
                tssLabel.ForeColor = Color.Red
                tssLabel.Text = " " & sTxt.Remove(0, 1)
            ElseIf sTxt.StartsWith("?") Then
                tssLabel.ForeColor = SystemColors.Highlight
                tssLabel.Text = " " & sTxt.Remove(0, 1)
            ElseIf sTxt.StartsWith("|") Then
                tssLabel.Visible = False
                tssLabelB.Visible = True
                tssLabelB.ForeColor = Color.Red
                tssLabelB.Text = " " & sTxt.Remove(0, 1)
            ElseIf sTxt.StartsWith("$") Then
                tssLabel.Visible = False
                tssLabelB.Visible = True
                tssLabelB.ForeColor = SystemColors.Highlight
                tssLabelB.Text = " " & sTxt.Remove(0, 1)
            Else
                tssLabel.Text = " " & sTxt
            End If
        End If
    End Sub

End Class
