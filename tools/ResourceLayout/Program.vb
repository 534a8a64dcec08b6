Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Lays the page's markup out as the string resource that the page class reads: section i of
''' the markup file (sections are split by lines of #####) fills the i-th slice that the page
''' class passes to WriteUTF8ResourceString, padded with spaces before its last line break.
''' Writes the result as a Win32 resource file with one resource of type 101.
''' Arguments: the page class, the markup file, the .res file to write.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim slices As MatchCollection = Regex.Matches(File.ReadAllText(args(0)), "WriteUTF8ResourceString\(__w, (\d+), (\d+)")
        Dim sections() As String = Regex.Split(File.ReadAllText(args(1)).Replace(vbCrLf, vbLf), "\n#####\n")
        If sections.Length <> slices.Count Then
            Console.Error.WriteLine("{0}: {1} sections for {2} slices", args(1), sections.Length, slices.Count)
            Return 1
        End If
        Dim data As New List(Of Byte)
        For i As Integer = 0 To slices.Count - 1
            Dim offset As Integer = CInt(slices(i).Groups(1).Value)
            Dim size As Integer = CInt(slices(i).Groups(2).Value)
            Dim length As Integer = Encoding.UTF8.GetByteCount(sections(i))
            Dim lastBreak As Integer = sections(i).LastIndexOf(vbLf)
            If offset <> data.Count OrElse length > size OrElse lastBreak < 0 Then
                Console.Error.WriteLine("{0}: section {1} ({2} bytes) does not fit the slice at {3} of {4} bytes", args(1), i, length, offset, size)
                Return 1
            End If
            data.AddRange(Encoding.UTF8.GetBytes(sections(i).Insert(lastBreak, New String(" "c, size - length))))
        Next
        Using writer As New BinaryWriter(File.Create(args(2)))
            WriteEntry(writer, 0, New Byte() {})
            WriteEntry(writer, 101, data.ToArray())
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' One .res entry: sizes, type and name as the same ordinal (Mono looks the string resource
    ''' up by its name, 101), neutral language, the data padded to four bytes. The file starts
    ''' with an empty entry of type 0.
    ''' </summary>
    Sub WriteEntry(ByVal writer As BinaryWriter, ByVal type As UShort, ByVal data() As Byte)
        writer.Write(data.Length)
        writer.Write(32)
        writer.Write(&HFFFFUS)
        writer.Write(type)
        writer.Write(&HFFFFUS)
        writer.Write(type)
        writer.Write(New Byte(15) {})
        writer.Write(data)
        writer.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
    End Sub
End Module
