' Runs a background worker that logs its startup settings and then wakes once a minute. Each time
' the clock hour changes, it asks the shared database object to delete old alert messages, once
' for each cleanup day count above zero. The constructor starts the worker and blocks until the
' worker has logged and signalled m_Start. StopIt sets m_Stop, signals m_Done to cut the wait
' short, and blocks until the worker sets m_Kill on its way out.
Option Explicit On
Imports System.Threading
Imports System.Data.OleDb
Imports TTexter.DataBase
Imports Pop3
Public Class HouseCleaningThreadClass

    Private c_Version As String = "0.0.0.1"
    Private DBObj As AccessDBClass
    Public m_Stop As Boolean
    Private m_Thread As Thread
    Private InMsgQue As Queue
    Public OutQue As Queue
    Event MsgEvent(ByVal str As String)
    Public m_Kill As New ManualResetEvent(False)
    Public m_Done As New ManualResetEvent(False)
    Public m_Start As New ManualResetEvent(False)
    Public m_InMessage As New ManualResetEvent(False)
    Public m_pForm As Form1

    Sub New(ByRef db As AccessDBClass)
        DBObj = db
        m_Stop = False
        Try
            m_Thread = New Thread(AddressOf HouseThr)
            m_Thread.Start()
        Catch ex As Exception
            WriteToLog(ALERT_LEVEL.LOG_FATAL, ex.ToString)
        End Try
        m_Start.WaitOne()
    End Sub

    Private Sub WriteToLog(ByVal errorlevel As ALERT_LEVEL, ByVal str As String)
        ' Log text is dropped while no form is attached.
        If (Not m_pForm Is Nothing) Then
            m_pForm.WriteToListBox(errorlevel, HDR_ID.NONE, str)
        End If
    End Sub


    ''' <summary>
    ''' Setting m_Stop to True is the stop request. m_Done ends the 60 second wait at once. This
    ''' blocks until HouseThr sets m_Kill.
    ''' </summary>
    Public Sub StopIt()
        m_Stop = True
        m_Done.Set()
        m_Kill.WaitOne()
    End Sub

    Private Sub HouseThr()
        Dim str As String
        Dim LastHr As Integer = 0
        Try
            m_Stop = False
            InMsgQue = New Queue
            OutQue = New Queue
            str = "Started " & c_Version & vbCrLf
            If (g_Options.DatabaseLog = True) Then
                str = str & "  Database Log Enabled" & vbCrLf
            Else
                str = str & "  Database Log Disabled" & vbCrLf
            End If
            If (g_Options.DatabaseInCleanupDays > 0) Then
                str = str & "  Database In Cleanup is Set for " & g_Options.DatabaseInCleanupDays & " Days" & vbCrLf
            End If
            If (g_Options.DatabaseOutCleanupDays > 0) Then
                str = str & "  Database Out Cleanup is Set for " & g_Options.DatabaseOutCleanupDays & " Days" & vbCrLf
            End If
            WriteToLog(ALERT_LEVEL.LOG_DATABASE, str)
            m_Start.Set()
            LastHr = Now.Hour
            Do While (Not Me.m_Stop)
                ' A signalled m_Done ends the loop at once, while a 60 second timeout returns
                ' False and falls through to the hour check.
                If (Me.m_Done.WaitOne(60000, True)) Then
                    Exit Do
                End If
                ' Cleanup runs only when the hour differs from the last one seen: started at
                ' 14:20, the wake just after 15:00 sees 15, deletes, and records 15, so nothing
                ' more runs until 16.
                If Not LastHr = Now.Hour Then
                    If (g_Options.DatabaseInCleanupDays > 0) Then
                        DBObj.DelAlertMessageFromDate(g_Options.DatabaseInCleanupDays)
                    End If
                    If (g_Options.DatabaseOutCleanupDays > 0) Then
                        DBObj.DelAlertMessageFromDate(g_Options.DatabaseOutCleanupDays)
                    End If
                    LastHr = Now.Hour
                End If
            Loop
        Catch ex As Exception
            WriteToLog(ALERT_LEVEL.LOG_FATAL, "Exception " & ex.ToString)
        Finally
        End Try
        ' This is set whether the loop ended normally or by exception, so the wait in StopIt
        ' always returns.
        m_Kill.Set()
    End Sub


End Class
