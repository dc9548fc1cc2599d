' Provides shared logging and XML-attribute helpers used through static fields set by the host.
' AppLog writes a timestamped line naming the calling method to a log file and, if a status text
' box has been assigned, shows the message there too. AppDebugLog passes messages on to AppLog
' only when FullLogging is true. Errors raised while logging are shown in a message box and not
' rethrown.
Imports System.IO
Imports System.Diagnostics
Imports System.Reflection

Public Class JALTALORCommon
    Public Shared FullLogging As Boolean
    Public Shared StatusTextBox As Windows.Forms.TextBox
    Public Shared CabLogFile As String
    Public Shared MainLogFile As String
    ''' <summary>
    ''' Returns the attribute's value when it exists; otherwise it returns "" or, with Numeric, "0".
    ''' A missing attribute makes GetNamedItem return Nothing, and reading .Value then throws the
    ''' NullReferenceException caught below.
    ''' </summary>
    Public Shared Function GetAttrIfExist(ByVal Node As Xml.XmlNode, ByVal Attribute As String, Optional ByVal Numeric As Boolean = False) As String
        Dim val As String = ""
        If Numeric Then val = "0"
        Try
            val = Node.Attributes.GetNamedItem(Attribute).Value
        Catch e As NullReferenceException
            ' Do nothing, since this error is expected if no matching attribute is defined. 
        Catch e As Exception
            AppLog(e.GetType.ToString & " - " & e.Message)
        End Try
        Return val
    End Function

    Public Shared Sub AppDebugLog(ByVal Message As String, Optional UseStatusText As Boolean = True, Optional WriteToCabLog As Boolean = True)
        Try
            If FullLogging Then
                AppLog("Debug: " & Message)
            End If
        Catch e As Exception
            MsgBox(e.StackTrace, MsgBoxStyle.Exclamation, e.Message)
        End Try
    End Sub

    Public Shared Sub AppLog(ByVal Message As String)
        Try
            Dim s As New StackTrace
            ' Frame 1 is whoever called AppLog. When that caller is AppDebugLog, frame 2 is used
            ' instead, so the log names the method that asked for the debug message.
            Dim f As StackFrame = s.GetFrame(1)
            Dim m As MethodBase = f.GetMethod()

            If m.Name = "AppDebugLog" Then
                f = s.GetFrame(2)
                m = f.GetMethod()
            End If

            Dim LogMessage As String = Now.ToShortDateString & " " & Now.ToShortTimeString & ", " & m.DeclaringType.Name & "." & m.Name & ", " & Message

            ' The log path is filled in lazily on first use, so a path assigned before that point
            ' is kept.
            If MainLogFile = "" Then
                MainLogFile = Environment.CurrentDirectory & "\cabtool.log"
            End If

            Dim sw As StreamWriter = File.AppendText(MainLogFile)
            sw.WriteLine(LogMessage)
            sw.Flush()
            sw.Close()

            If Not IsNothing(StatusTextBox) Then
                Dim StatusMessage As String = Now.ToShortTimeString & " - " & Message
                ' New lines are prepended, so the newest status message shows at the top.
                StatusTextBox.Text = StatusMessage & vbCrLf & StatusTextBox.Text
            End If
        Catch e As Exception
            MsgBox(e.StackTrace, MsgBoxStyle.Exclamation, e.Message)
        End Try
    End Sub
End Class
