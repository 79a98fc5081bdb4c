' Loads a .NET assembly at run time and reaches its types, constructors, methods, properties and
' enum values only through reflection, so callers can use a library without a compile-time
' reference. Each instance holds one assembly in _assembly, chosen by a constructor from a file
' path, a list of strong-name versions or a partial name. Every instance lookup then resolves type
' names against that assembly. The lookups catch their exceptions and return Nothing (or the
' default of T), so a missing assembly, type or member appears as a Nothing result instead of an
' exception. Two shared helpers read the name, file version and link time of an assembly file
' without needing an instance.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.IO

Public Class LateBinding
    ''' <summary>
    ''' Holds the simple name, file version and link time of one assembly file, as filled in by
    ''' getFileData.
    ''' </summary>
    Public Class FileData
        Public Property name As String
        Public Property version As String
        Public Property datum As DateTime
    End Class
    ''' <summary>
    ''' The assembly every instance lookup uses. It stays Nothing when loading fails, and each
    ''' lookup then ends in its catch and returns Nothing.
    ''' </summary>
    Private _assembly As Assembly
    ''' <summary>
    ''' With isFile set, library is a file name relative to the current directory and is loaded from
    ''' that path; a missing file shows a message. Otherwise library is treated as an assembly name
    ''' and loaded by partial name.
    ''' </summary>
    Public Sub New(ByVal library As String, ByVal isFile As Boolean)
        Dim fileName As String = Path.Combine(My.Computer.FileSystem.CurrentDirectory, library)
        If isFile Then
            If File.Exists(fileName) Then
                _assembly = Assembly.LoadFile(fileName)
            Else
                _assembly = Nothing
                MsgBox("Datei '" & library & "' ist nicht vorhanden!")
            End If
        Else
            loadPartialAssembly(library)
        End If
    End Sub

    Public Sub New(ByVal library As String, ByVal versions() As String)
        'assemby details
        'mscorlib, Version=4.0.0.0, 
        'Culture=neutral, PublicKeyToken=b77a5c561934e089
        'Samples.Bcl, Version=1.0.0.0, 
        'Culture=neutral, PublicKeyToken=null
        ' Possible versions of this library stored in decreasing 
        ' order of date of release  (most recent first)
        For Each vers As String In versions
            ' Each entry has the form version|token. The first entry that loads wins. An entry
            ' without a bar, or one naming a version that is not present, throws and is skipped.
            Try
                Dim ver() As String = Split(vers, "|")
                'Assembly.Load() must have the full strong name
                _assembly = Assembly.Load(library & ", Version=" & ver(0) & ", Culture=neutral, PublicKeyToken=" & ver(1))
                Exit For
            Catch ex As Exception
                'we'll keep trying till we exhaust all possibilities
            End Try
        Next
        ' Couldn't find any of the versions requested, so try
        ' to load any that's available
        If _assembly Is Nothing Then
            'load any library matching name
            loadPartialAssembly(library)
        End If
    End Sub

    ''' <summary>
    ''' Loads an assembly matching the simple name alone; any exception is swallowed.
    ''' </summary>
    Private Sub loadPartialAssembly(ByVal library As String)
        Try
            _assembly = Assembly.LoadWithPartialName(library)
        Catch ex As Exception
            'assembly not found, can ignore error
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is absent. Otherwise it loads the file to read its simple
    ''' name, its file version from the version resource and its link time from the PE header. An
    ''' empty directory means the current directory.
    ''' </summary>
    Public Shared Function getFileData(ByVal library As String, Optional ByVal directory As String = "") As LateBinding.FileData

        If directory = "" Then
            directory = My.Computer.FileSystem.CurrentDirectory
        End If
        Dim fileName As String = Path.Combine(directory, library)
        If File.Exists(fileName) Then
            Dim ass As Assembly = Assembly.LoadFile(fileName)
            Dim d As New FileData
            d.name = ass.GetName.Name
            d.version = FileVersionInfo.GetVersionInfo(ass.Location).FileVersion
            d.datum = LateBinding.getLinkerTimestampUtc(ass.Location)
            Return d
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The class name is matched ignoring case, and the enum member is read as the public static
    ''' field of that name. An unknown type or member yields Nothing.
    ''' </summary>
    Public Function getEnumValue(ByVal cls As String, ByVal value As String) As Object
        Try
            Dim mType As Type = _assembly.GetType(cls, False, True)
            Return mType.GetField(value).GetValue(Nothing)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Under the PE format, the 4 bytes at offset 60 hold the position of the PE header, and the
    ''' link time sits 8 bytes after it, behind the 4-byte signature, machine and section count. For
    ''' example, if bytes 60 to 63 read 128, the timestamp is read from bytes 136 to 139 and added
    ''' as seconds to the Unix epoch.
    ''' </summary>
    Public Shared Function getLinkerTimestampUtc(ByVal filePath As String) As DateTime

        Const PeHeaderOffset As Integer = 60
        Const LinkerTimestampOffset As Integer = 8
        ' An upper bound of 2048 gives a 2049-byte buffer that the header offsets are read from.
        ' The ReadWrite share mode lets the file be read while another process has it open for
        ' writing.
        Dim b(2048) As Byte
        Dim s As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Try
            s.Read(b, 0, b.Length)
        Finally
            s.Close()
        End Try

        Dim i As Integer = BitConverter.ToInt32(b, PeHeaderOffset)
        Dim secondsSince1970 As Integer = BitConverter.ToInt32(b, i + LinkerTimestampOffset)
        Dim dt As New DateTime(1970, 1, 1)
        dt = dt.AddSeconds(secondsSince1970)
        Return dt
    End Function

    ''' <summary>
    ''' With no parameters the parameterless constructor is used. Otherwise the constructor is
    ''' chosen by the run-time types of the arguments, so a Nothing argument or a missing matching
    ''' constructor ends in the catch and returns Nothing.
    ''' </summary>
    Public Function LoadClass(ByVal sClassName As String, Optional ByVal parameters() As Object = Nothing) As Object
        Try
            Dim mType As Type
            ' Get a type object from assembly JOB: we supply the exact class name to fetch
            mType = _assembly.GetType(sClassName, False, False)
            If mType Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            Dim cInfo As Reflection.ConstructorInfo
            If parameters Is Nothing Then
                Dim aType(-1) As Type
                cInfo = mType.GetConstructor(aType)
            Else
                Dim aType(parameters.Length - 1) As Type
                Dim i As Integer
                For i = 0 To parameters.Length - 1
                    aType(i) = parameters(i).GetType()
                Next
                cInfo = mType.GetConstructor(aType)
            End If
            ' Now create an instance of the class, - useing parameters for constructor
            Dim oClass As Object = cInfo.Invoke(parameters)
            If oClass Is Nothing Then Throw New ArgumentException("Can't instantiate type " & sClassName)
            Return oClass
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the case-sensitive type lookup and writes any failure message to the console before
    ''' returning Nothing.
    ''' </summary>
    Public Function getProperty(ByVal cls As String, ByVal prop As String, ByVal obj As Object) As Object
        Try
            Dim objType As Type = _assembly.GetType(cls)
            Dim propInfo As PropertyInfo = objType.GetProperty(prop)
            Return propInfo.GetValue(obj, Nothing)
        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' For an instance, the overload is chosen by the run-time types of the arguments. For a shared
    ''' call (cls is Nothing), the first method with that name is taken, whatever its signature.
    ''' Failures are written to the console and return Nothing.
    ''' </summary>
    Public Function LoadMethod(ByVal sClassName As String, ByVal cls As Object _
    , ByVal subName As String, Optional ByVal parameters() As Object = Nothing) As Object
        Try
            Dim mType As Type = _assembly.GetType(sClassName, False, False)
            If mType Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            Dim result As MethodInfo = Nothing
            ' Note that specifying exact parameter types allows to avoid
            ' problems with overloaded methods
            If Not cls Is Nothing Then
                'instance method
                If parameters Is Nothing Then
                    Dim aType(-1) As Type
                    result = mType.GetMethod(subName, aType)
                Else
                    Dim aType(parameters.Length - 1) As Type
                    Dim i As Integer
                    For i = 0 To parameters.Length - 1
                        aType(i) = parameters(i).GetType()
                    Next
                    result = mType.GetMethod(subName, aType)
                End If
            Else
                For Each mi As MethodInfo In mType.GetMethods()
                    If mi.Name = subName Then
                        result = mi
                        Exit For
                    End If
                Next
            End If

            ' No match, return Nothing
            If result Is Nothing Then Return Nothing
            ' invoke the method
            Return result.Invoke(cls, parameters)
        Catch ex As Exception
            System.Console.Write(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for an unknown type name, and also when no assembly is loaded.
    ''' </summary>
    Public Function GetClassType(ByVal sClassName As String) As System.Type
        Try
            Return _assembly.GetType(sClassName, False, False)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Works like LoadMethod, but the found method is closed over T with MakeGenericMethod before
    ''' it is invoked. The shared path only considers generic methods with that name. Any failure
    ''' returns the default of T.
    ''' </summary>
    Public Function LoadMethod(Of T)(ByVal sClassName As String, ByVal cls As Object, ByVal subName As String, Optional ByVal parameters() As Object = Nothing) As T
        Try
            Dim mtype As Type = _assembly.GetType(sClassName, False, False)
            If mtype Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            'It gets more cumbersome because of generic methods. 
            'If the method is generic (C#-wise), you need to get the info 
            'differently, and then use MakeGenericMethod to create a method 
            'on which you can call Invoke -- whew!
            Dim result As MethodInfo = Nothing
            Dim i As Integer
            If Not cls Is Nothing Then
                'instance method
                If parameters Is Nothing Then
                    Dim aType(-1) As Type
                    result = mtype.GetMethod(subName, aType)
                Else
                    Dim aType(parameters.Length - 1) As Type
                    For i = 0 To parameters.Length - 1
                        aType(i) = parameters(i).GetType()
                    Next
                    result = mtype.GetMethod(subName, aType)
                End If
            Else
                'Shared method
                For Each mi As MethodInfo In mtype.GetMethods()
                    If mi.Name = subName AndAlso mi.IsGenericMethod Then
                        result = mi
                        Exit For
                    End If
                Next
            End If
            ' No match, return Nothing
            If result Is Nothing Then Return Nothing
            Dim method As MethodInfo = result.MakeGenericMethod(GetType(T))
            Return method.Invoke(cls, parameters)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Resolves both the declaring type sClassName and the type argument genericName from the
    ''' loaded assembly, closes the found method over that type argument and invokes it. Failures
    ''' return Nothing.
    ''' </summary>
    Public Function LoadGenericMethod(ByVal sClassName As String, ByVal cls As Object, ByVal subName As String, ByVal genericName As String, Optional ByVal parameters() As Object = Nothing) As Object

        Try
            Dim mparmtype As Type = _assembly.GetType(sClassName, False, False)
            If mparmtype Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            Dim mClassType As Type = _assembly.GetType(genericName, False, False)
            If mClassType Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            'It gets more cumbersome because of generic methods. 
            'If the method is generic (C#-wise), you need to get the info 
            'differently, and then use MakeGenericMethod to create a method 
            'on which you can call Invoke -- whew!
            Dim result As MethodInfo = Nothing
            Dim i As Integer
            If Not cls Is Nothing Then
                'instance method
                If parameters Is Nothing Then
                    Dim aType(-1) As Type
                    result = mparmtype.GetMethod(subName, aType)
                Else
                    Dim aType(parameters.Length - 1) As Type
                    For i = 0 To parameters.Length - 1
                        aType(i) = parameters(i).GetType()
                    Next
                    result = mparmtype.GetMethod(subName, aType)
                End If
            Else
                'Shared method
                For Each mi As MethodInfo In mparmtype.GetMethods()
                    If mi.Name = subName AndAlso mi.IsGenericMethod Then
                        result = mi
                        Exit For
                    End If
                Next
            End If
            ' No match, return Nothing
            If result Is Nothing Then Return Nothing
            Dim method As MethodInfo = result.MakeGenericMethod(mClassType)
            Return method.Invoke(cls, parameters)
        Catch ex As Exception

        End Try
        Return Nothing


    End Function

    ''' <summary>
    ''' A Nothing value selects the read path, so this method cannot assign Nothing. A given index
    ''' is passed as the single indexer argument. Setting always returns Nothing.
    ''' </summary>
    Public Function LoadProperty(ByVal sClassName As String, ByVal cls As Object, ByVal name As String, _
                                 ByVal value As Object, Optional ByVal index As Object = Nothing) As Object
        ' Get a type object from assembly JOB: we supply the exact class name to fetch
        Try
            Dim mType As Type = _assembly.GetType(sClassName, False, False)
            If mType Is Nothing Then Throw New ArgumentException("Can't load type " & sClassName)
            Dim result As PropertyInfo = mType.GetProperty(name)
            If value Is Nothing Then
                ' GET
                If index Is Nothing Then
                    'property
                    Return result.GetValue(cls)
                Else
                    'Property with parameters
                    Dim indexerVal(0) As Object
                    indexerVal(0) = index
                    Return result.GetValue(cls, indexerVal)
                End If
            Else
                'SET
                result.SetValue(cls, value)
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

End Class
