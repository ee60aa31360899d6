' Stand-in for Obretor.Net.Tools.SDK (the maker's toolkit, not to be had here): small working
' logging, path, XML and string helpers with the members the Library calls.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

Namespace Obretor.Net.Tools.SDK.Core

    Public Interface IGenericLoggingService
        Sub AppendError(message As String)
        Sub AppendError(ex As Exception, withStackTrace As Boolean)
        Sub AppendAlert(message As String)
        Sub AppendDebug(message As String)
    End Interface

    Public NotInheritable Class PathsUtils
        ''' <summary>a and b joined by one backslash.</summary>
        Public Shared Function CombineWinPath(a As String, b As String) As String
            Return a.TrimEnd("\"c) & "\" & b.TrimStart("\"c)
        End Function
    End Class

    Public NotInheritable Class ObjectsUtils
        Public Shared Function ConvertToXML(obj As Object) As String
            Dim serializer As New XmlSerializer(obj.GetType())
            Using writer As New StringWriter()
                serializer.Serialize(writer, obj)
                Return writer.ToString()
            End Using
        End Function

        ''' <summary>Reads xml and copies its public properties into instance.</summary>
        Public Shared Sub LoadInstanceFromXML(xml As String, instance As Object)
            Dim serializer As New XmlSerializer(instance.GetType())
            Dim loaded As Object
            Using reader As New StringReader(xml)
                loaded = serializer.Deserialize(reader)
            End Using
            For Each p As PropertyInfo In instance.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then
                    p.SetValue(instance, p.GetValue(loaded, Nothing), Nothing)
                End If
            Next
        End Sub
    End Class

    Public Module ExtensionMethods
        <Extension()>
        Public Function IsNullOrWhitespaces(value As String) As Boolean
            Return String.IsNullOrWhiteSpace(value)
        End Function
    End Module

End Namespace

Namespace Obretor.Net.Tools.SDK.Core.Logging

    ''' <summary>A logger that writes nothing.</summary>
    Public Class NullSingleFileLoggingService
        Implements IGenericLoggingService

        Public Sub AppendError(message As String) Implements IGenericLoggingService.AppendError
        End Sub
        Public Sub AppendError(ex As Exception, withStackTrace As Boolean) Implements IGenericLoggingService.AppendError
        End Sub
        Public Sub AppendAlert(message As String) Implements IGenericLoggingService.AppendAlert
        End Sub
        Public Sub AppendDebug(message As String) Implements IGenericLoggingService.AppendDebug
        End Sub
    End Class

    ''' <summary>Writes each entry as a timestamped line, with its level, into one file.</summary>
    Public Class SingleFileLoggingService
        Implements IGenericLoggingService

        Public Enum FileSizeFormats As Long
            GigaByte = 1073741824L
        End Enum

        Private ReadOnly _filePath As String
        Private _maxBytes As Long = 0

        Private Sub New(filePath As String)
            _filePath = filePath
        End Sub

        Public Shared Function GetNew(folder As String, name As String, extension As String) As SingleFileLoggingService
            Return New SingleFileLoggingService(PathsUtils.CombineWinPath(folder, name & extension))
        End Function

        ''' <summary>Empties the file once it grows past size units.</summary>
        Public Sub CleanOnFileSizeReached(size As Long, format As FileSizeFormats)
            _maxBytes = size * CLng(format)
        End Sub

        Private Sub Append(level As String, message As String)
            SyncLock Me
                If _maxBytes > 0 AndAlso File.Exists(_filePath) AndAlso New FileInfo(_filePath).Length > _maxBytes Then
                    File.WriteAllText(_filePath, "")
                End If
                File.AppendAllText(_filePath, String.Format("{0:yyyy-MM-dd HH:mm:ss} [{1}] {2}{3}", DateTime.Now, level, message, Environment.NewLine))
            End SyncLock
        End Sub

        Public Sub AppendError(message As String) Implements IGenericLoggingService.AppendError
            Append("ERROR", message)
        End Sub
        Public Sub AppendError(ex As Exception, withStackTrace As Boolean) Implements IGenericLoggingService.AppendError
            Append("ERROR", If(withStackTrace, ex.ToString(), ex.Message))
        End Sub
        Public Sub AppendAlert(message As String) Implements IGenericLoggingService.AppendAlert
            Append("ALERT", message)
        End Sub
        Public Sub AppendDebug(message As String) Implements IGenericLoggingService.AppendDebug
            Append("DEBUG", message)
        End Sub
    End Class

End Namespace
