''' <summary>
''' A plain INI settings file: [section] lines, each followed by its key=value lines.
''' </summary>
Public Class IniFile
   Private ReadOnly sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

   ''' <summary>
   ''' Reads the file's sections and keys. Unless append is set, what was held before is dropped.
   ''' </summary>
   Public Sub Load(ByVal path As String, ByVal append As Boolean)
      If Not append Then sections.Clear()
      Dim section As String = Nothing
      For Each line As String In System.IO.File.ReadAllLines(path)
         line = line.Trim()
         If line.StartsWith("[") AndAlso line.EndsWith("]") Then
            section = line.Substring(1, line.Length - 2).Trim()
         ElseIf section IsNot Nothing AndAlso line.Contains("=") Then
            Dim split As Integer = line.IndexOf("=")
            SetKeyValue(section, line.Substring(0, split).Trim(), line.Substring(split + 1).Trim())
         End If
      Next
   End Sub

   ''' <summary>
   ''' Writes every section and key, and an empty file when nothing is set.
   ''' </summary>
   Public Sub Save(ByVal path As String)
      Dim lines As New List(Of String)
      For Each section In sections
         lines.Add("[" & section.Key & "]")
         For Each key In section.Value
            lines.Add(key.Key & "=" & key.Value)
         Next
         lines.Add("")
      Next
      System.IO.File.WriteAllLines(path, lines)
   End Sub

   ''' <summary>
   ''' Gives "" for a missing section or key.
   ''' </summary>
   Public Function GetKeyValue(ByVal section As String, ByVal key As String) As String
      Dim keys As Dictionary(Of String, String) = Nothing
      Dim value As String = Nothing
      If sections.TryGetValue(section, keys) AndAlso keys.TryGetValue(key, value) Then Return value
      Return ""
   End Function

   Public Sub SetKeyValue(ByVal section As String, ByVal key As String, ByVal value As String)
      If Not sections.ContainsKey(section) Then
         sections(section) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
      End If
      sections(section)(key) = value
   End Sub
End Class
