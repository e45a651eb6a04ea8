' Stand-in for the maker's base library OFB_Base, which is not in the repository and no registry
' serves: only the members frmJoinFam calls, written from its callers. GetLizenz always refuses.
Option Explicit On
Imports System.IO
Imports System.Text
Public Class OFB_Base

    ReadOnly sSetFiNa As String = "\OFB_Base.ini"

    ''' <summary>
    ''' Both folders are the program folder; they only go on into DefineDirs_Lng.
    ''' </summary>
    Public Sub GetProjectDirs(ByRef ProjectAppDir As String, ByRef ProjectLngDir As String)
        ProjectAppDir = Path.GetDirectoryName(Application.ExecutablePath)
        ProjectLngDir = ProjectAppDir
    End Sub
    Public Function GetCommandLineArgs() As String()
        Dim asArgs() As String = Environment.GetCommandLineArgs()
        Dim asRet(asArgs.Length - 2) As String
        Array.Copy(asArgs, 1, asRet, 0, asRet.Length)
        Return asRet
    End Function
    ''' <summary>
    ''' The ini folder is the user folder, made when missing; the language folder is the project
    ''' folder if it holds the first language file, else the program folder.
    ''' </summary>
    Public Sub DefineDirs_Lng(sAppDir As String, sUsrDir As String, ProjectAppDir As String, ProjectLngDir As String,
                              ByRef sIniDir As String, ByRef sLngDir As String, ByRef boIniUsrDir As Boolean,
                              sLng() As String, cTyp As Char)
        Directory.CreateDirectory(sUsrDir)
        sIniDir = sUsrDir
        boIniUsrDir = True
        sLngDir = IIf(File.Exists(ProjectLngDir & "\" & sLng(0)), ProjectLngDir, sAppDir)
    End Sub
    ''' <summary>
    ''' No licence can be had here: always 1 (no licence), sTxt stays empty.
    ''' </summary>
    Public Function GetLizenz(ByRef sTxt As String, xDat As String, TestLic As Boolean, asDirs() As String) As Integer
        sTxt = ""
        Return 1
    End Function
    ''' <summary>
    ''' Reads "GedEdit=", "LogEdit=" and "BaseDir=" lines from OFB_Base.ini in the ini folder, else
    ''' the program folder; an editor not given is "", the base folder stays unchanged.
    ''' </summary>
    Public Sub GetBaseSetting(sIniDir As String, sAppDir As String, ByRef sTxtGedEdit As String,
                              ByRef sTxtLogEdit As String, ByRef sBaseDir As String, iTyp As Integer)
        sTxtGedEdit = ""
        sTxtLogEdit = ""
        Dim sFiNa As String = IIf(File.Exists(sIniDir & sSetFiNa), sIniDir & sSetFiNa, sAppDir & sSetFiNa)
        If Not File.Exists(sFiNa) Then Return
        For Each sLine As String In File.ReadAllLines(sFiNa, Encoding.Default)
            Dim i As Integer = sLine.IndexOf("=")
            If i < 1 Then Continue For
            Dim sVal As String = sLine.Substring(i + 1).Trim
            Select Case sLine.Substring(0, i).Trim.ToLower
                Case "gededit"
                    sTxtGedEdit = sVal
                Case "logedit"
                    sTxtLogEdit = sVal
                Case "basedir"
                    If sVal.Length > 0 Then sBaseDir = sVal
            End Select
        Next
    End Sub
    ''' <summary>
    ''' The first line of the first of the two files that exists, else "".
    ''' </summary>
    Public Function Get1LineIniFile(sFiNa As String, sFiNa2 As String, boCreate As Boolean) As String
        Dim sTxt As String = Nothing
        For Each s As String In New String() {sFiNa, sFiNa2}
            If File.Exists(s) Then
                Using oFiR As New StreamReader(s, Encoding.Default)
                    sTxt = oFiR.ReadLine
                End Using
                Exit For
            End If
        Next
        Return IIf(IsNothing(sTxt), "", sTxt)
    End Function
    ''' <summary>
    ''' Replaces %1 to %4 in sTxt by the values as text.
    ''' </summary>
    Public Function InsDat(sTxt As String, o1 As Object, o2 As Object, o3 As Object, o4 As Object) As String
        Return sTxt.Replace("%1", CStr(o1)).Replace("%2", CStr(o2)).Replace("%3", CStr(o3)).Replace("%4", CStr(o4))
    End Function
    ''' <summary>
    ''' Writes and deletes a test file in the folder of sFiNa; on failure shows sMsg (%1 = folder).
    ''' </summary>
    Public Function CheckOutFolder_Ok(sFiNa As String, sAppDir As String, sMsg As String, sCaption As String) As Boolean
        Dim sDir As String = Path.GetDirectoryName(sFiNa)
        Try
            Dim sTest As String = Path.Combine(sDir, "~jf" & Guid.NewGuid.ToString("N") & ".tmp")
            File.WriteAllText(sTest, "")
            File.Delete(sTest)
            Return True
        Catch ex As Exception
            MessageBox.Show(InsDat(sMsg, sDir, "", "", ""), sCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' True for a UTF-8 file: byte order mark, or valid UTF-8 with non-ASCII bytes. JoinFam passes
    ''' False and the file stays unchanged; converting is not done here.
    ''' </summary>
    Public Function CheckAndConvert2Utf8N(sFiNa As String, boConvert As Boolean) As Boolean
        Dim b() As Byte = File.ReadAllBytes(sFiNa)
        If b.Length >= 3 AndAlso b(0) = &HEF AndAlso b(1) = &HBB AndAlso b(2) = &HBF Then Return True
        If Array.TrueForAll(b, Function(x) x < &H80) Then Return False
        Try
            Call New UTF8Encoding(False, True).GetString(b)
            Return True
        Catch ex As DecoderFallbackException
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads the value of the header's CHAR line into sTxt and sCharSet; bCharset becomes 0 UTF-8,
    ''' 1 ANSI, 2 ANSEL, 3 ASCII and stays as it is for anything else.
    ''' </summary>
    Public Sub GetHeadData(sFiNa As String, ByRef bCharset As Byte, ByRef sTxt As String, ByRef sCharSet As String)
        sTxt = ""
        sCharSet = ""
        Using oFiR As New StreamReader(sFiNa, Encoding.Default)
            oFiR.ReadLine()
            Dim sLine As String = oFiR.ReadLine
            While Not IsNothing(sLine) AndAlso Not sLine.TrimStart.StartsWith("0")
                If sLine.TrimStart.StartsWith("1 CHAR ") Then
                    sTxt = sLine.TrimStart.Substring(7).Trim
                    sCharSet = sTxt
                    Exit While
                End If
                sLine = oFiR.ReadLine
            End While
        End Using
        Select Case sTxt.ToUpper
            Case "UTF-8", "UTF8"
                bCharset = 0
            Case "ANSI"
                bCharset = 1
            Case "ANSEL"
                bCharset = 2
            Case "ASCII"
                bCharset = 3
        End Select
    End Sub
    ''' <summary>
    ''' UTF-8 for a UTF-8 file, else Encoding.Default.
    ''' </summary>
    Public Function FileOpen4Read(sFiNa As String, boDetectBom As Boolean) As StreamReader
        Return New StreamReader(sFiNa, If(CheckAndConvert2Utf8N(sFiNa, False), Encoding.UTF8, Encoding.Default), boDetectBom)
    End Function

End Class
