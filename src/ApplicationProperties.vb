' Holds application-wide state. ApplicationInfo keeps the main MDI window and gives each Form
' added to that window's controls the window's icon. It also gathers runtime environment details,
' which LogMSEnvironment writes to the trace log only at Trace detail. ApplicationProperties is
' one shared instance whose recent data sources and platform manager data are persisted as a
' single serialized string in the user settings. Load must run before Properties reflects saved
' data, and Save writes whichever instance is current.
Option Strict On

Imports System.IO

''' <summary>
''' The identifier-taking constructor chains to the parameterless one through MyClass.New, so base
''' initialization runs before Identifier is assigned.
''' </summary>
Public Class LOVCommandControlVisualPropertyMemento : Inherits SetMemento
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal id As String)
        MyClass.New()
        Me.Identifier = id
    End Sub

End Class

''' <summary>
''' Every member is Shared; StartTime is captured with Now when the type is first initialized.
''' </summary>
Public Class ApplicationInfo
    Public Shared StartTime As Date = Now

    Private Shared _MainMDIWindow As MainForm
    Public Shared Property MainMDIWindow() As MainForm
        Get
            Return _MainMDIWindow
        End Get
        Set(ByVal value As MainForm)
            ' The handler is detached from the old window before the field is replaced, so a
            ' discarded window stops restyling forms after it has been swapped out.
            If _MainMDIWindow IsNot Nothing Then
                RemoveHandler _MainMDIWindow.ControlAdded, AddressOf NewFormAdded
            End If
            _MainMDIWindow = value
            If _MainMDIWindow IsNot Nothing Then
                AddHandler _MainMDIWindow.ControlAdded, AddressOf NewFormAdded
            End If
        End Set
    End Property

    Private Shared Sub NewFormAdded(ByVal sender As Object, ByVal e As ControlEventArgs)
        ' Controls that are not Forms are ignored, and the icon is read from whichever window is
        ' current when the event fires.
        Dim f As Form = TryCast(e.Control, Form)
        If f IsNot Nothing Then
            f.Icon = MainMDIWindow.Icon
        End If
    End Sub

    'The drive Windows is installed is normally C: but don't assume it.
    Public Shared Function SystemDrive() As String
        ' Only an exception triggers the "C:" fallback; if the variable is unset,
        ' ExpandEnvironmentVariables returns the text "%SystemDrive%" unchanged.
        Try
            Return System.Environment.ExpandEnvironmentVariables("%SystemDrive%")
        Catch ex As Exception
            ' .NET should be implemented on just about everything that has it
            ' But if this is one breaking case assume the best and get up and running
            Return "C:"
        End Try
    End Function

    Public Shared Function LoadedAssemblies() As System.Reflection.AssemblyName()
        ' The names come from the executing assembly's reference list, not from the assemblies
        ' actually loaded into the process.
        Return MainAssembly().GetReferencedAssemblies
    End Function

    Public Shared Function MainAssembly() As System.Reflection.Assembly
        ' GetExecutingAssembly returns the assembly containing this code, whichever assembly made
        ' the call.
        Return System.Reflection.Assembly.GetExecutingAssembly
    End Function

    ''' <summary>
    ''' Write the environment information to the trace log
    ''' </summary>
    Public Shared Sub LogMSEnvironment()
        ' Returning early avoids gathering every environment variable and special folder when the
        ' output would be discarded.
        If TraceLog.TraceDetail < TraceLog.TraceDetailLevel.Trace Then
            Return
        End If

        For Each e As String In MSEnvironment()
            TraceLog.Log(TraceLog.TraceEntry.Information, TraceLog.TraceDetailLevel.Trace, e)
        Next
    End Sub

    ''' <summary>
    ''' Pull .Net interesting environmental/VM stuff that isn't always readily recognised
    ''' </summary>
    Public Shared Function MSEnvironment() As ArrayList
        Dim strings As New ArrayList
        ' One Try covers every step, so a failure partway keeps the entries already added, then
        ' logs the exception and appends its text.
        Try
            strings.Add(String.Format("CommandLine: {0}", System.Environment.CommandLine))

            Dim args() As String = System.Environment.GetCommandLineArgs()
            strings.Add(String.Format("GetCommandLineArgs: {0}", String.Join(", ", args)))

            strings.Add(String.Format("CurrentDirectory: {0}", System.Environment.CurrentDirectory))
            strings.Add(String.Format("MachineName: {0}", System.Environment.MachineName))

            ' The newline is written as character codes, so on Windows the entry reads "NewLine:
            ' 13 10 ".
            Dim newLineBuilder As New System.Text.StringBuilder("NewLine: ")
            For Each newLineC As Char In System.Environment.NewLine.ToCharArray
                newLineBuilder.Append(AscW(newLineC))
                newLineBuilder.Append(" ")
            Next
            strings.Add(newLineBuilder.ToString)

            strings.Add(String.Format("OSVersion: {0}", System.Environment.OSVersion.ToString))
            strings.Add(String.Format("SystemDirectory: {0}", System.Environment.SystemDirectory))
            strings.Add(String.Format("TickCount: {0}", System.Environment.TickCount))
            strings.Add(String.Format("UserDomainName: {0}", System.Environment.UserDomainName))
            strings.Add(String.Format("UserInteractive: {0}", System.Environment.UserInteractive))
            strings.Add(String.Format("UserName: {0}", System.Environment.UserName))
            strings.Add(String.Format("Version: {0}", System.Environment.Version.ToString))

            strings.Add(String.Format("WorkingSet: {0}", System.Environment.WorkingSet))
            strings.Add("SystemDrive: " & System.Environment.ExpandEnvironmentVariables("%SystemDrive%"))
            strings.Add("SystemRoot: " & System.Environment.ExpandEnvironmentVariables("%SystemRoot%"))
            strings.Add("TemporaryDirectory" & System.Environment.GetEnvironmentVariable("TEMP"))

            Dim env As DictionaryEntry
            ' Enumerating the IDictionary from GetEnvironmentVariables yields DictionaryEntry
            ' items, one line per variable.
            For Each env In System.Environment.GetEnvironmentVariables()
                strings.Add(String.Format("EnvironmentVariable({0}) = {1}", env.Key, env.Value))
            Next

            Dim specialFolder As Type = GetType(System.Environment.SpecialFolder)
            ' Each SpecialFolder name is parsed back to its enum value, so names that share a
            ' value each get their own line; GetFolderPath returns an empty path for folders
            ' absent on the machine.
            For Each folder As String In System.Enum.GetNames(specialFolder)
                strings.Add(String.Format("Special folder ({0}) = {1}", folder, System.Environment.GetFolderPath(CType([Enum].Parse(specialFolder, folder), System.Environment.SpecialFolder))))
            Next

            Dim logicalDrives() As String = System.Environment.GetLogicalDrives()
            strings.Add(String.Format("GetLogicalDrives: {0}", String.Join(", ", logicalDrives)))

        Catch ex As Exception
            TraceLog.Log(ex)
            strings.Add(ex.ToString)
        End Try
        Return strings
    End Function
End Class

Public Class ApplicationProperties : Inherits RepositoryObject

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' These two public fields are the state that Save serializes and Load restores.
    ''' </summary>
    Public RecentRepositoryDataSources As New RepositoryObjectCollection
    Public PlatformManagerProperties As New PlatformManagerDataSet

#Region " Singleton Implementation "

    ''' <summary>
    ''' Created at type initialization, so Properties is never Nothing before Load; Load replaces
    ''' this field, and references taken earlier keep pointing at the old instance.
    ''' </summary>
    Private Shared _appProps As New ApplicationProperties

    Public Shared ReadOnly Property Properties() As ApplicationProperties
        Get
            Return _appProps
        End Get
    End Property

#End Region

#Region " Serialization, deserialization "

    ''' <summary>
    ''' Used to Serialize into a string the readonly properties that should be presistance after exit.
    ''' </summary>
    Public Shared Sub Save()
        Dim s As StringWriter = Nothing
        Try
            ' The instance is serialized to an in-memory string and stored in one user setting,
            ' and My.Settings.Save persists it; on failure the setting stays unassigned and only a
            ' log entry is written.
            s = New System.IO.StringWriter
            Repository.Serializer.Serialize(s, _appProps)
            My.Settings.ApplicationProperties = s.ToString
            My.Settings.Save()
        Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            If s IsNot Nothing Then
                s.Close()
            End If
        End Try
    End Sub

    Public Shared Function Load() As ApplicationProperties
        ' A fresh default is assigned first, so if reading or deserializing throws, the default
        ' instance is kept and returned.
        _appProps = New ApplicationProperties
        Dim s As StringReader = Nothing
        Try
            s = New System.IO.StringReader(My.Settings.ApplicationProperties)
            ' CType throws when the deserialized object is a different type, and the catch then
            ' leaves the default in place.
            _appProps = CType(Repository.Serializer.Deserialize(s), ApplicationProperties)
        Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            If s IsNot Nothing Then
                s.Close()
            End If
        End Try
        Return _appProps
    End Function

#End Region

End Class
