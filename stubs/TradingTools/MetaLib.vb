' Replacement for the outside TradingTools library: MetaLib reads a MetaStock data folder (the MASTER
' and EMASTER index files and the Fn.DAT price files, whose numbers are Microsoft Binary Format
' singles). Only the members that LorveRio calls. The project's root namespace is TradingTools.
Imports System.IO

Public Class MetaLib
    Private _dir As String
    Private _access As FileAccess
    Private ReadOnly _securities As New List(Of Security)
    Private _active As MasterRecord
    Private _pos As Integer

    ''' <summary>The last failure (kept after CloseDirectory, callers show it then).</summary>
    Public Property LastError As Exception

    Public ReadOnly Property Securities As List(Of Security)
        Get
            Return _securities
        End Get
    End Property

    Public ReadOnly Property ActiveMasterRecord As MasterRecord
        Get
            Return _active
        End Get
    End Property

    Public Function IsMetaStockDirectory(path As String) As Boolean
        Return FindFile(path, "MASTER") IsNot Nothing
    End Function

    Public Function OpenDirectory(path As String, access As FileAccess) As Boolean
        CloseDirectory()
        Try
            Dim master = FindFile(path, "MASTER")
            If master Is Nothing Then Throw New DirectoryNotFoundException(path & " is not a MetaStock folder (no MASTER file).")
            ' MASTER: 53-byte records after a 53-byte header whose first two bytes hold the record count.
            Dim m = File.ReadAllBytes(master)
            Dim count = Math.Min(CInt(BitConverter.ToUInt16(m, 0)), m.Length \ 53 - 1)
            For i = 1 To count
                Dim o = i * 53
                If m(o) > 0 Then
                    _securities.Add(New Security With {.FileNumber = m(o), .Fields = m(o + 4),
                                                       .Name = Ascii(m, o + 7, 16), .Symbol = Ascii(m, o + 36, 14)})
                End If
            Next
            ' EMASTER: 192-byte records; the long name (offset 139) replaces the 16-character name.
            Dim emaster = FindFile(path, "EMASTER")
            If emaster IsNot Nothing Then
                Dim e = File.ReadAllBytes(emaster)
                For o = 192 To e.Length - 192 Step 192
                    Dim longName = Ascii(e, o + 139, 53)
                    Dim fileNumber = e(o + 2)
                    Dim sec = _securities.FirstOrDefault(Function(s) s.FileNumber = fileNumber)
                    If sec IsNot Nothing AndAlso longName.Length > 0 Then sec.Name = longName
                Next
            End If
            _dir = path
            _access = access
            Return True
        Catch ex As Exception
            LastError = ex
            Return False
        End Try
    End Function

    Public Sub CloseDirectory()
        _dir = Nothing
        _securities.Clear()
        _active = Nothing
        _pos = 0
    End Sub

    Public Function SymbolExists(symbol As String) As Boolean
        Return Find(symbol) IsNot Nothing
    End Function

    ''' <summary>Selects a security, reads its bars in date order and puts the cursor on the first.</summary>
    Public Function OpenSecuritySymbol(symbol As String) As Boolean
        _active = Nothing
        _pos = 0
        Try
            Dim sec = Find(symbol)
            If sec Is Nothing Then Throw New KeyNotFoundException("Symbol " & symbol & " is not in the MetaStock folder " & _dir & ".")
            Dim b = File.ReadAllBytes(DataFile(sec))
            Dim recLen = sec.Fields * 4
            Dim records As New List(Of PriceRecord)
            ' Record 1 is the file header; fields: Date, [Time], [Open], High, Low, Close, Volume, [OI].
            For o = recLen To b.Length - recLen Step recLen
                Dim r As New PriceRecord With {.Date = New PriceDate With {.MLDateInt = CInt(Mbf(b, o)) + 19000000}}
                Dim k = o + 4
                If sec.Fields >= 8 Then r.Time = CInt(Mbf(b, k)) : k += 4
                If sec.Fields >= 6 Then r.Open = Mbf(b, k) : k += 4
                r.High = Mbf(b, k)
                r.Low = Mbf(b, k + 4)
                r.Close = Mbf(b, k + 8)
                r.Volume = Mbf(b, k + 12)
                records.Add(r)
            Next
            _active = New MasterRecord With {.Security = sec,
                .PriceRecords = records.OrderBy(Function(r) r.Date.MLDateInt).ThenBy(Function(r) r.Time).ToList()}
            Return True
        Catch ex As Exception
            LastError = ex
            Return False
        End Try
    End Function

    ''' <summary>Removes the security's MASTER and EMASTER entries and deletes its data file.</summary>
    Public Sub DeleteSecurity(symbol As String)
        If _access = FileAccess.Read Then Throw New UnauthorizedAccessException("The MetaStock folder is open read-only.")
        Dim sec = Find(symbol)
        If sec Is Nothing Then Throw New KeyNotFoundException("Symbol " & symbol & " is not in the MetaStock folder " & _dir & ".")
        Dim data = DataFile(sec)
        RemoveEntry(FindFile(_dir, "MASTER"), 53, 0, sec.FileNumber)
        Dim emaster = FindFile(_dir, "EMASTER")
        If emaster IsNot Nothing Then RemoveEntry(emaster, 192, 2, sec.FileNumber)
        If data IsNot Nothing Then File.Delete(data)
        _securities.Remove(sec)
        If _active IsNot Nothing AndAlso _active.Security Is sec Then _active = Nothing : _pos = 0
    End Sub

    Public ReadOnly Property PriceRecordsLeft As Integer
        Get
            If _active Is Nothing Then Return 0
            Return _active.PriceRecords.Count - _pos
        End Get
    End Property

    Public Function ReadPriceRecord() As PriceRecord
        If PriceRecordsLeft <= 0 Then Throw New InvalidOperationException("No price record left to read.")
        _pos += 1
        Return _active.PriceRecords(_pos - 1)
    End Function

    Public Sub SeekForFirstRecord()
        _pos = 0
    End Sub

    Public Sub SeekForLastRecord()
        _pos = LastIndex()
    End Sub

    ''' <summary>Moves the cursor by n records, stopping at the first and the last record.</summary>
    Public Sub Seek(n As Integer)
        _pos = Math.Max(0, Math.Min(_pos + n, LastIndex()))
    End Sub

    ''' <summary>A plain modal list of the folder's securities; Nothing when cancelled.</summary>
    Public Function ShowMetaStockDirectoryBrowser(title As String, dir As String) As Security
        Dim folder As New MetaLib
        folder.OpenDirectory(dir, FileAccess.Read)
        Using dlg As New Form, list As New ListBox, ok As New Button, cancel As New Button
            dlg.Text = title
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.MinimizeBox = False
            dlg.MaximizeBox = False
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.ClientSize = New Size(344, 380)
            list.SetBounds(12, 12, 320, 320)
            For Each s In folder.Securities
                list.Items.Add(s.Symbol & " - " & s.Name)
            Next
            AddHandler list.DoubleClick, Sub() If list.SelectedIndex >= 0 Then dlg.DialogResult = DialogResult.OK
            ok.Text = "OK"
            ok.SetBounds(176, 344, 75, 25)
            ok.DialogResult = DialogResult.OK
            cancel.Text = "Cancel"
            cancel.SetBounds(257, 344, 75, 25)
            cancel.DialogResult = DialogResult.Cancel
            dlg.Controls.AddRange({list, ok, cancel})
            dlg.AcceptButton = ok
            dlg.CancelButton = cancel
            If dlg.ShowDialog() = DialogResult.OK AndAlso list.SelectedIndex >= 0 Then Return folder.Securities(list.SelectedIndex)
        End Using
        Return Nothing
    End Function

    Private Function LastIndex() As Integer
        If _active Is Nothing Then Return 0
        Return Math.Max(_active.PriceRecords.Count - 1, 0)
    End Function

    Private Function Find(symbol As String) As Security
        Return _securities.FirstOrDefault(Function(s) String.Equals(s.Symbol, symbol, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function DataFile(sec As Security) As String
        Dim f = FindFile(_dir, "F" & sec.FileNumber & ".DAT")
        If f Is Nothing Then f = FindFile(_dir, "F" & sec.FileNumber & ".MWD")
        If f Is Nothing Then Throw New FileNotFoundException("Data file F" & sec.FileNumber & ".DAT is missing in " & _dir & ".")
        Return f
    End Function

    ''' <summary>File names in a MetaStock folder are matched without regard to case.</summary>
    Private Shared Function FindFile(dir As String, name As String) As String
        If String.IsNullOrEmpty(dir) OrElse Not Directory.Exists(dir) Then Return Nothing
        Return Directory.GetFiles(dir).FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), name, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Sub RemoveEntry(indexFile As String, size As Integer, fileNumberAt As Integer, fileNumber As Integer)
        Dim b = File.ReadAllBytes(indexFile)
        Dim kept As New List(Of Byte)(b.Take(size))
        For o = size To b.Length - size Step size
            If b(o + fileNumberAt) <> fileNumber Then kept.AddRange(b.Skip(o).Take(size))
        Next
        Dim count = kept.Count \ size - 1
        kept(0) = CByte(count And 255)
        kept(1) = CByte(count >> 8)
        File.WriteAllBytes(indexFile, kept.ToArray())
    End Sub

    Private Shared Function Ascii(b As Byte(), offset As Integer, length As Integer) As String
        Return System.Text.Encoding.ASCII.GetString(b, offset, length).Split(ChrW(0))(0).Trim()
    End Function

    ''' <summary>Microsoft Binary Format single (mantissa bytes 0-2, sign bit 7 of byte 2, exponent byte 3) to IEEE.</summary>
    Private Shared Function Mbf(b As Byte(), offset As Integer) As Single
        Dim exponent = CInt(b(offset + 3))
        If exponent < 2 Then Return 0
        Dim ieee(3) As Byte
        ieee(0) = b(offset)
        ieee(1) = b(offset + 1)
        ieee(2) = CByte(((exponent - 2) << 7 And &H80) Or (b(offset + 2) And &H7F))
        ieee(3) = CByte((b(offset + 2) And &H80) Or ((exponent - 2) >> 1))
        Return BitConverter.ToSingle(ieee, 0)
    End Function
End Class
