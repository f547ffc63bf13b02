Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text


Public Class Persist
    Private Shared m_path As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & Path.DirectorySeparatorChar

    Private Shared Function DeSerializeAnObjectTraditional(ByRef thisObject As Object, ByRef xmlOfAnObject As String) As Boolean
        Dim blnReturnValue As Boolean = False

        If Not thisObject Is Nothing Then
            Try
                Dim sReader As New StringReader(xmlOfAnObject)
                Dim xmlReader As New XmlTextReader(sReader)
                ' A DOCTYPE in the text makes the read throw, and with no resolver no external
                ' resource is fetched.
                xmlReader.DtdProcessing = DtdProcessing.Prohibit
                xmlReader.XmlResolver = Nothing
                'Create an XML serializer for the object’s type.
                Dim xmlSerializer As XmlSerializer
                Try
                    xmlSerializer = New XmlSerializer(thisObject.GetType)
                    'Deserialize the object from its stored XML and return success to this procedure’s caller.
                    thisObject = xmlSerializer.Deserialize(xmlReader)
                    blnReturnValue = True
                Catch ex As Exception
                Finally
                    xmlReader.Close()
                    sReader.Close()
                    sReader.Dispose()
                End Try
            Catch ex As Exception
                'If any exception occured, write an error and leave the object's value unmodified.
                Debug.WriteLine(ex.ToString)
            End Try
        End If

        'Return the only thing returned from this procedure.
        Return blnReturnValue
    End Function
    Private Shared Function SerializeAnObjectTraditional(ByRef thisObject As Object, ByRef xmlOfAnObject As String) As Boolean
        Dim blnReturnValue As Boolean = False

        'Prepare storage for the serialized output.
        Dim memoryStreamObj As New MemoryStream
        Try
            'Prepare storage for the serialized output.
            Dim xmlDocument As New XmlDocument
            'Create an XML serializer for the object’s type.
            Dim xmlSerializer As New XmlSerializer(thisObject.GetType)
            'Serialize the object to memory and rewind the stream.
            xmlSerializer.Serialize(memoryStreamObj, thisObject)
            ' Serialize leaves the stream at its end, so without the rewind Load would read
            ' nothing and throw.
            memoryStreamObj.Position = 0

            'Load the stream into the XML object and extract the string.
            xmlDocument.Load(memoryStreamObj)
            'Set the string to the output string and return success.
            xmlOfAnObject = xmlDocument.InnerXml
            blnReturnValue = True
        Catch ex As Exception
            blnReturnValue = False
        Finally
            memoryStreamObj.Close()
            memoryStreamObj.Dispose()
        End Try

        Return blnReturnValue
    End Function

    Private Shared Function SerializeAnObject(ByRef thisObject As Object) As String

        Dim xmlOfAnObject As String = ""

        'No checkedlistbox contol to be serialized/deserialized using the traditional method provided above
        If thisObject.GetType Is GetType(System.Windows.Forms.CheckedListBox) Then
            With CType(thisObject, Windows.Forms.CheckedListBox)
                If .Items.Count > 0 Then
                    For i As Integer = 0 To .Items.Count - 1
                        ' Items that are not strings are skipped and do not survive a save.
                        If .Items(i).GetType() Is GetType(String) Then
                            If .CheckedIndices.Contains(i) Then
                                ' Each line is the tick flag, a comma, then the text. For example,
                                ' "a" ticked and "b" not gives "1,a" CRLF "0,b".
                                xmlOfAnObject &= "1," & CStr(.Items(i)) & vbCrLf
                            Else
                                xmlOfAnObject &= "0," & CStr(.Items(i)) & vbCrLf
                            End If
                        End If
                    Next
                End If
            End With

            'No listbox contol to be serialized/deserialized using the traditional method provided above
        ElseIf thisObject.GetType Is GetType(System.Windows.Forms.ListBox) Then
            With CType(thisObject, Windows.Forms.ListBox)
                If .Items.Count > 0 Then
                    For i As Integer = 0 To .Items.Count - 1
                        If .Items(i).GetType() Is GetType(String) Then
                            xmlOfAnObject &= CStr(.Items(i)) & vbCrLf
                        End If
                    Next
                End If
            End With

        Else

            If Not SerializeAnObjectTraditional(thisObject, xmlOfAnObject) Then
                'When a traditional object fails to serialize, it needs to be included in the checklist above, otherwise it needs to be explained here!
                'Nothing tells Save to keep the file that is there.
                Return Nothing
            End If
        End If

        'Remove the trailing vbCrLf if found
        If xmlOfAnObject.EndsWith(vbCrLf) Then xmlOfAnObject = xmlOfAnObject.Substring(0, xmlOfAnObject.Length - 2)

        Return xmlOfAnObject

    End Function

    Private Shared Sub DeSerializeAnObject(ByRef thisObject As Object, ByRef xmlOfAnObject As String)
        If Not thisObject Is Nothing Then

            'No checkedlistbox contol to be serialized/deserialized using the traditional method provided above
            If thisObject.GetType Is GetType(System.Windows.Forms.CheckedListBox) Then
                With CType(thisObject, Windows.Forms.CheckedListBox)
                    Dim tempString() As String = Split(xmlOfAnObject, vbCrLf)
                    For i As Integer = 0 To tempString.Length - 1
                        ' A line must have a comma at index 1. Any flag other than "1" means not
                        ' ticked.
                        If tempString(i).Length > 1 AndAlso tempString(i).Chars(1) = ","c Then
                            Dim isChecked As Boolean = (tempString(i).Chars(0) = "1"c)
                            ' The text is trimmed, so leading and trailing spaces are lost, and a
                            ' blank entry is skipped.
                            tempString(i) = tempString(i).Remove(0, 2).Trim()
                            If tempString(i).Length > 0 Then
                                ' Existing items are kept and only their tick is set. A duplicate
                                ' text updates the first match.
                                If Not .Items.Contains(tempString(i)) Then .Items.Add(tempString(i))
                                .SetItemChecked(.Items.IndexOf(tempString(i)), isChecked)
                            End If
                        End If
                    Next
                End With

                'No listbox contol to be serialized/deserialized using the traditional method provided above
            ElseIf thisObject.GetType Is GetType(System.Windows.Forms.ListBox) Then
                With CType(thisObject, Windows.Forms.ListBox)
                    Dim tempString() As String = Split(xmlOfAnObject, vbCrLf)
                    For i As Integer = 0 To tempString.Length - 1
                        ' Empty lines and items already present are not added.
                        If tempString(i).Length > 0 AndAlso Not .Items.Contains(tempString(i)) Then .Items.Add(tempString(i))
                    Next
                End With


            Else

                If Not DeSerializeAnObjectTraditional(thisObject, xmlOfAnObject) Then
                    'When a traditional object fails to serialize, it needs to be included in the checklist above, otherwise it needs to be explained here!
                End If
            End If
        End If
    End Sub

    Private Shared Function LoadBufferFromFile(ByVal filename As String) As Byte()
        ' A missing or unreadable file yields an empty array.
        Dim buffer(-1) As Byte
        Try
            If File.Exists(filename) Then
                Dim tempBuffer() As Byte
                Dim fs As FileStream
                fs = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
                ' An empty file gives a zero-length array, since ReDim with -1 makes no elements.
                ReDim tempBuffer(CInt(fs.Length - 1))
                fs.Read(tempBuffer, 0, tempBuffer.Length)
                fs.Close()
                buffer = tempBuffer
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try

        Return buffer
    End Function

    Private Shared Function LoadFromFile(ByVal filename As String) As String
        ' Bytes are read as ASCII, so this must match the encoding used in SaveToFile.
        Return New String(Encoding.ASCII.GetChars(LoadBufferFromFile(filename)))
    End Function
    Public Shared Sub Load(ByVal filename As String, ByRef thisObject As Object)
        ' The ".ini" suffix is added here, so callers pass the bare name.
        DeSerializeAnObject(thisObject, LoadFromFile(m_path & filename & ".ini"))
    End Sub

    Private Shared Sub SaveToFile(ByVal filename As String, ByVal content() As Byte)
        Try
            ' FileMode.Create overwrites any existing file. Errors are only logged, and the caller
            ' is not told.
            Dim fs As New FileStream(filename, FileMode.Create)
            fs.Write(content, 0, content.Length)
            fs.Close()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Shared Sub SaveToFile(ByVal filename As String, ByVal content As String)
        ' Characters outside ASCII are written as "?", so such text does not come back unchanged.
        SaveToFile(filename, Encoding.ASCII.GetBytes(content))
    End Sub
    Public Shared Sub Save(ByVal filename As String, ByRef thisObject As Object)
        Dim xmlOfAnObject As String = SerializeAnObject(thisObject)
        If xmlOfAnObject IsNot Nothing Then SaveToFile(m_path & filename & ".ini", xmlOfAnObject)
    End Sub
End Class

Public Class MachineID
    ''' <summary>
    ''' A new value is made once per process and shared by every caller. It is never saved.
    ''' </summary>
    Private Shared m_ID As String = Guid.NewGuid.ToString

    Public Shared ReadOnly Property ID() As String
        Get
            Return m_ID
        End Get
    End Property
End Class
