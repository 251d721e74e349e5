Imports System.IO

''' <summary>
''' Writes the page's static markup as the Win32 resource that the page class reads (ReadStringResource):
''' a .res file holding one resource of type 0xEBB, name 101. Arguments: the markup file, the .res file.
''' </summary>
Module Program
    Sub Main(args As String())
        Dim data As Byte() = File.ReadAllBytes(args(0))
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(args(1))))
        Using w As New BinaryWriter(File.Create(args(1)))
            ' The empty entry that opens every .res file.
            w.Write(0) : w.Write(32) : w.Write(&HFFFF) : w.Write(&HFFFF) : w.Write(0) : w.Write(0) : w.Write(0) : w.Write(0)
            ' Data size, header size, type 0xEBB, name 101, data version, memory flags and language, version, characteristics.
            w.Write(data.Length) : w.Write(32) : w.Write(&HEBBFFFF) : w.Write(&H65FFFF) : w.Write(0) : w.Write(&H30) : w.Write(0) : w.Write(0)
            w.Write(data)
            w.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
        End Using
    End Sub
End Module
