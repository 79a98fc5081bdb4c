' Loads a .NET assembly file from a directory and creates its types, calls its methods (plain or
' generic) and sets its properties by name through reflection. The constructor stores the loaded
' assembly in a field that every instance member reads, so an instance whose file was not found
' has no assembly, and its members then return Nothing or do nothing. The shared members need no
' instance. They report an assembly file's name, file version and the build time read from its PE
' header.
Imports HPR6
Imports System.IO

Public Class LateBinding

    Private _assembly As System.Reflection.Assembly

    Public Sub New(ByVal library As String)
        ' The library name is resolved against the current directory, not against the location of
        ' the running program.
        Dim assFile = Path.Combine(My.Computer.FileSystem.CurrentDirectory, library)
        If System.IO.File.Exists(assFile) Then
            _assembly = Reflection.Assembly.LoadFile(assFile)
        Else
            ' Leaving the field empty makes later lookups throw inside their Try blocks, so those
            ' calls return Nothing instead of failing.
            _assembly = Nothing
            MsgBox("Datei '" & library & "' ist nicht vorhanden!")
        End If
    End Sub


    Public Class FileData
        Public Property name As String
        Public Property version As String
        Public Property datum As System.DateTime
    End Class

    ''' <summary>
    ''' An empty directory falls back to the current directory. Returns Nothing when the file does
    ''' not exist.
    ''' </summary>
    Public Shared Function getFileData(library As String, Optional directory As String = "") As FileData
        If directory = "" Then
            directory = My.Computer.FileSystem.CurrentDirectory
        End If
        Dim assFile = System.IO.Path.Combine(directory, library)
        If System.IO.File.Exists(assFile) Then
            Dim _assembly = Reflection.Assembly.LoadFile(assFile)
            Dim dateidaten As New FileData()
            dateidaten.name = _assembly.GetName.Name
            ' The file version comes from the Win32 version resource of the file, not from the
            ' assembly version in GetName.
            dateidaten.version = FileVersionInfo.GetVersionInfo(_assembly.Location).FileVersion
            dateidaten.datum = LateBinding.getLinkerTimestampUtc(_assembly.Location)
            Return dateidaten
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Reads the first 2049 bytes, because New Byte(2048) has indices 0 to 2048, so the PE header
    ''' must start inside that range. Bytes 60 to 63 hold the offset of the PE signature, and the
    ''' 32-bit linker timestamp sits 8 bytes after it. For example, offset 128 makes the method read
    ''' bytes 136 to 139, and a stored value of 86400 gives 2 January 1970 00:00.
    ''' </summary>
    Public Shared Function getLinkerTimestampUtc(ByVal filePath As String) As DateTime
        Const PeHeaderOffset As Integer = 60
        Const LinkerTimestampOffset As Integer = 8
        Dim b = New Byte(2048) {}
        Using s = New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            s.Read(b, 0, b.Length)
        End Using
        Dim i = BitConverter.ToInt32(b, PeHeaderOffset)
        Dim secondsSince1970 = BitConverter.ToInt32(b, i + LinkerTimestampOffset)
        ' The DateTime is built without a Kind, so callers must treat it as UTC themselves.
        Dim dt = New DateTime(1970, 1, 1, 0, 0, 0)
        dt = dt.AddSeconds(secondsSince1970)

        Return dt
    End Function

    ''' <summary>
    ''' Creates an instance of the named type and returns Nothing on any failure, including an
    ''' unknown type, no matching constructor or an exception thrown by the constructor.
    ''' </summary>
    Public Function LoadClass(ByVal sClassName As String, ParamArray parameters() As Object) As Object
        Try
            Dim [cType] As Type = _assembly.GetType(sClassName, False, False)
            If [cType] Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            Dim cInfo As Reflection.ConstructorInfo
            ' An empty ParamArray also leads to a parameterless constructor, because the loop
            ' builds a zero-length type array.
            If parameters Is Nothing Then
                cInfo = [cType].GetConstructor(Type.GetTypeArray({}))
            Else
                Dim end_size = parameters.Length - 1
                Dim parmType(end_size) As Type
                For i As Integer = 0 To end_size
                    ' Matching uses the exact runtime type of each argument, and a Nothing
                    ' argument throws here, so the method returns Nothing.
                    parmType(i) = parameters(i).GetType
                Next i
                cInfo = [cType].GetConstructor(parmType)
            End If

            Dim r As Object = cInfo.Invoke(parameters)
            If r Is Nothing Then Throw New ArgumentException("Can't instantiate type " & sClassName)
            Return r
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Pass cls as Nothing to call a shared method. Failures write their message to the console and
    ''' return Nothing.
    ''' </summary>
    Public Function LoadMethod(ByVal sClassName As String, ByVal cls As Object, ByVal subName As String, ParamArray parameters() As Object) As Object
        Try
            Dim [cType] As Type = _assembly.GetType(sClassName, False, False)
            If [cType] Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            Dim mInfo As Reflection.MethodInfo
            mInfo = Nothing
            If cls IsNot Nothing Then
                If parameters Is Nothing Then
                    mInfo = [cType].GetMethod(subName, Type.GetTypeArray({}))
                Else
                    Dim end_size = parameters.Length - 1
                    Dim parmType(end_size) As Type
                    For i As Integer = 0 To end_size
                        parmType(i) = parameters(i).GetType
                    Next i
                    mInfo = [cType].GetMethod(subName, parmType)
                End If

            Else
                ' Without an instance, overloads are not told apart. The first public method whose
                ' name matches is used, whatever its parameters.
                For Each m In [cType].GetMethods()
                    If m.Name = subName Then
                        mInfo = m
                        Exit For
                    End If
                Next
            End If
            If mInfo Is Nothing Then Return Nothing
            Return mInfo.Invoke(cls, parameters)
        Catch ex As Exception
            Console.Write(ex.Message)
            Return Nothing
        End Try

    End Function
    Public Function GetClassType(ByVal sClassName As String) As Type
        Try
            Dim [cType] As Type = _assembly.GetType(sClassName, False, False)
            Return [cType]
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as LoadMethod, but the method found is closed over T before it is called. On
    ''' failure the result is Nothing converted to T, which is the default value of T.
    ''' </summary>
    Public Function LoadMethod(Of T)(ByVal sClassName As String, ByVal cls As Object, ByVal subName As String, ParamArray parameters() As Object) As T
        Try
            Dim [cType] As Type = _assembly.GetType(sClassName, False, False)
            If [cType] Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            Dim mInfo As Reflection.MethodInfo
            mInfo = Nothing
            If cls IsNot Nothing Then
                If parameters Is Nothing Then
                    mInfo = [cType].GetMethod(subName, Type.GetTypeArray({}))
                Else
                    Dim end_size = parameters.Length - 1
                    Dim parmType(end_size) As Type
                    For i As Integer = 0 To end_size
                        parmType(i) = parameters(i).GetType
                    Next i
                    mInfo = [cType].GetMethod(subName, parmType)
                End If

            Else
                For Each m In [cType].GetMethods()
                    ' Only generic methods are considered here, because MakeGenericMethod below
                    ' needs one.
                    If m.Name = subName AndAlso m.IsGenericMethod Then
                        mInfo = m
                        Exit For
                    End If
                Next
            End If
            If mInfo Is Nothing Then Return Nothing
            Dim method = mInfo.MakeGenericMethod(GetType(T))
            Return method.Invoke(cls, parameters)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Like the generic LoadMethod, except that the type argument is resolved by name from the same
    ''' loaded assembly rather than given at compile time.
    ''' </summary>
    Public Function LoadGenericMethod(ByVal sClassName As String, ByVal cls As Object, ByVal subName As String, ByVal genericName As String, ParamArray parameters() As Object) As Object
        Try
            Dim cType2 As Type
            Dim [cType] As Type = _assembly.GetType(sClassName, False, False)
            If [cType] Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            cType2 = _assembly.GetType(genericName, False, False)
            If cType2 Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            Dim mInfo As Reflection.MethodInfo
            mInfo = Nothing
            If cls IsNot Nothing Then
                If parameters Is Nothing Then
                    mInfo = [cType].GetMethod(subName, Type.GetTypeArray({}))
                Else
                    Dim end_size = parameters.Length - 1
                    Dim parmType(end_size) As Type
                    For i As Integer = 0 To end_size
                        parmType(i) = parameters(i).GetType
                    Next i
                    mInfo = [cType].GetMethod(subName, parmType)
                End If

            Else
                For Each m In [cType].GetMethods()
                    If m.Name = subName AndAlso m.IsGenericMethod Then
                        mInfo = m
                        Exit For
                    End If
                Next
            End If
            If mInfo Is Nothing Then Return Nothing
            Dim method = mInfo.MakeGenericMethod(cType2)
            Return method.Invoke(cls, parameters)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Sets a public property by name on cls, which is Nothing for a shared property. Any error,
    ''' including an unknown property name, is swallowed without notice.
    ''' </summary>
    Public Sub LoadProperty(sClassName As String, cls As Object, name As String, value As Object)
        Try
            Dim [cType] As Type = _assembly.GetType(sClassName, False, False)
            If [cType] Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            Dim info As Reflection.PropertyInfo = [cType].GetProperty(name)
            info.SetValue(cls, value)
        Catch ex As Exception
        End Try
    End Sub
End Class
