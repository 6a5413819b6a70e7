' Stand-in for the CodeBase dBase library (c4dll.dll and its .NET CodeBase wrapper), the members 008 PictureClass calls.
' Real dBase IV work: .dbf header and records (C, N, M fields), .dbt memo blocks (text and binary), the tags given to
' d4create kept as an index in memory (rebuilt on open; the .mdx is a placeholder holding only the tag definitions),
' record locks within the process, access modes as file share modes, the safety flag on create.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text

Public Class CodeBase
    Public Shared Is64Bit As Boolean

    Public Structure FIELD4INFO
        Dim fName As String
        Dim ftype As String
        Dim flength As Integer
        Dim fdecimals As Integer
    End Structure

    Public Structure TAG4INFO
        Dim name As String
        Dim expression As String
        Dim unique As Integer
    End Structure

    Private Const r4after As Short = 2, r4eof As Short = 3, r4locked As Short = 50
    Private Const BlockSize As Integer = 512
    Private Shared ReadOnly Enc As Encoding = Encoding.GetEncoding(1252)
    Private Shared ReadOnly Tables As New Dictionary(Of String, Table)

    Private Class Code4
        Public AccessMode As Integer = 0
        Public Safety As Integer = 1
        Public LockAttempts As Integer = -1
    End Class

    Private Class Field4
        Public Data As Data4, Name As String, Type As Char, Length, Decimals, Offset As Integer
    End Class

    Private Class Tag4
        Public Name, Expression As String
    End Class

    ' One per file in the process: the open streams, the record count, the index and the record locks.
    Private Class Table
        Public Path As String, Dbf, Dbt As FileStream
        Public HeaderLen, RecLen, RecCount As Integer
        Public Fields As New List(Of Field4), TagDefs As New List(Of Tag4)
        Public Index As New Dictionary(Of Tag4, List(Of KeyValuePair(Of String, Integer)))
        Public Locks As New Dictionary(Of Integer, Data4), Users As New List(Of Data4)
    End Class

    ' One per d4open/d4create: the record buffer and position of that handle.
    Private Class Data4
        Public Code As Code4, T As Table, Mode As Integer, Handle As IntPtr
        Public Fields As New List(Of Field4), Tags As New List(Of Tag4), FieldHandles As New List(Of IntPtr), TagHandles As New List(Of IntPtr)
        Public SelTag As Tag4, RecNo As Integer, Buf As Byte(), Changed, Appending As Boolean
        Public Memos As New Dictionary(Of Field4, Byte())
    End Class

    Private Shared Function NewHandle(ByVal o As Object) As IntPtr
        Return GCHandle.ToIntPtr(GCHandle.Alloc(o))
    End Function

    Private Shared Function Obj(Of T As Class)(ByVal h As IntPtr) As T
        If h = IntPtr.Zero Then Return Nothing
        Return TryCast(GCHandle.FromIntPtr(h).Target, T)
    End Function

    Private Shared Function FileName(ByVal name As String, ByVal ext As String) As String
        name = name.Replace("\"c, Path.DirectorySeparatorChar)
        If Path.GetExtension(name) = "" Then name &= ext
        Return Path.GetFullPath(name)
    End Function

    Private Shared Function Share(ByVal mode As Integer) As FileShare
        Select Case mode
            Case 1 : Return FileShare.None       ' OPEN4DENY_RW
            Case 2 : Return FileShare.Read       ' OPEN4DENY_WRITE
            Case Else : Return FileShare.ReadWrite
        End Select
    End Function

    Public Shared Function code4init() As IntPtr
        Return NewHandle(New Code4)
    End Function

    Public Shared Function code4accessMode(ByVal c4 As IntPtr, ByVal mode As Integer) As Integer
        Dim c As Code4 = Obj(Of Code4)(c4)
        code4accessMode = c.AccessMode
        c.AccessMode = mode
    End Function

    Public Shared Function code4safety(ByVal c4 As IntPtr, ByVal value As Integer) As Short
        Dim c As Code4 = Obj(Of Code4)(c4)
        code4safety = CShort(c.Safety)
        c.Safety = value
    End Function

    Public Shared Function code4lockAttempts(ByVal c4 As IntPtr, ByVal value As Integer) As Short
        Dim c As Code4 = Obj(Of Code4)(c4)
        code4lockAttempts = CShort(c.LockAttempts)
        c.LockAttempts = value
    End Function

    ' Writes the .dbf header, field descriptors and end marker, the .dbt header block and the .mdx placeholder, then opens the table.
    Public Shared Function d4create(ByVal c4 As IntPtr, ByVal name As String, ByVal fields() As FIELD4INFO, ByVal tags() As TAG4INFO) As IntPtr
        Dim c As Code4 = Obj(Of Code4)(c4)
        Dim dbfName As String = FileName(name, ".dbf")
        If c.Safety <> 0 AndAlso File.Exists(dbfName) Then Return IntPtr.Zero
        If Tables.ContainsKey(dbfName) Then Return IntPtr.Zero
        Dim n As Integer = 0, recLen As Integer = 1, hasMemo As Boolean = False
        While n <= UBound(fields) AndAlso Not String.IsNullOrEmpty(fields(n).fName)
            recLen += fields(n).flength
            If UCase(fields(n).ftype) = "M" Then hasMemo = True
            n += 1
        End While
        Dim hdr(32 + 32 * n) As Byte
        hdr(0) = If(hasMemo, &H8B, &H3)
        StampDate(hdr)
        BitConverter.GetBytes(CUShort(hdr.Length)).CopyTo(hdr, 8)
        BitConverter.GetBytes(CUShort(recLen)).CopyTo(hdr, 10)
        hdr(29) = &H57                           ' language driver: ANSI (code page 1252)
        For i As Integer = 0 To n - 1
            Encoding.ASCII.GetBytes(UCase(fields(i).fName), 0, Math.Min(10, fields(i).fName.Length), hdr, 32 + 32 * i)
            hdr(32 + 32 * i + 11) = CByte(AscW(UCase(fields(i).ftype)(0)))
            hdr(32 + 32 * i + 16) = CByte(fields(i).flength)
            hdr(32 + 32 * i + 17) = CByte(fields(i).fdecimals)
        Next
        hdr(32 + 32 * n) = &HD
        Try
            Using fs As New FileStream(dbfName, FileMode.Create)
                fs.Write(hdr, 0, hdr.Length)
                fs.WriteByte(&H1A)
            End Using
            If hasMemo Then
                Dim memoHdr(BlockSize - 1) As Byte
                BitConverter.GetBytes(1).CopyTo(memoHdr, 0)
                Dim baseName As String = UCase(Path.GetFileNameWithoutExtension(dbfName))
                Encoding.ASCII.GetBytes(baseName, 0, Math.Min(8, baseName.Length), memoHdr, 8)
                memoHdr(18) = 2 : memoHdr(19) = 1
                BitConverter.GetBytes(CUShort(BlockSize)).CopyTo(memoHdr, 20)
                File.WriteAllBytes(Path.ChangeExtension(dbfName, ".dbt"), memoHdr)
            End If
            Dim tagList As New List(Of Tag4)
            For i As Integer = 0 To UBound(tags)
                If String.IsNullOrEmpty(tags(i).name) Then Exit For
                tagList.Add(New Tag4 With {.Name = UCase(tags(i).name), .Expression = UCase(tags(i).expression)})
            Next
            TagsOnDisk(dbfName) = tagList
        Catch ex As IOException
            Return IntPtr.Zero
        End Try
        Return d4open(c4, dbfName)
    End Function

    ' The .mdx placeholder holds the tag definitions as text, one "name=expression" a line, from which d4open rebuilds the index.
    ' (The .dbf header does not flag a production index, so other dBase readers leave it alone.)
    Private Shared Property TagsOnDisk(ByVal dbfName As String) As List(Of Tag4)
        Get
            Dim list As New List(Of Tag4)
            Dim f As String = Path.ChangeExtension(dbfName, ".mdx")
            If File.Exists(f) Then
                For Each line As String In File.ReadAllLines(f)
                    Dim p() As String = line.Split("="c)
                    If p.Length = 2 Then list.Add(New Tag4 With {.Name = p(0), .Expression = p(1)})
                Next
            End If
            Return list
        End Get
        Set(ByVal value As List(Of Tag4))
            Dim lines As New List(Of String)
            For Each t As Tag4 In value
                lines.Add(t.Name & "=" & t.Expression)
            Next
            File.WriteAllLines(Path.ChangeExtension(dbfName, ".mdx"), lines.ToArray)
        End Set
    End Property

    Private Shared Sub StampDate(ByVal hdr() As Byte)
        hdr(1) = CByte(Date.Today.Year - 1900) : hdr(2) = CByte(Date.Today.Month) : hdr(3) = CByte(Date.Today.Day)
    End Sub

    Public Shared Function d4open(ByVal c4 As IntPtr, ByVal name As String) As IntPtr
        Dim c As Code4 = Obj(Of Code4)(c4)
        Dim dbfName As String = FileName(name, ".dbf")
        SyncLock Tables
            Dim t As Table = Nothing
            If Tables.TryGetValue(dbfName, t) Then
                ' A second handle in the process: both must deny nothing (every open here is a read-write open).
                If c.AccessMode <> 0 OrElse t.Users.Exists(Function(u) u.Mode <> 0) Then Return IntPtr.Zero
            Else
                t = OpenTable(dbfName, c.AccessMode)
                If t Is Nothing Then Return IntPtr.Zero
                Tables(dbfName) = t
            End If
            Dim d As New Data4 With {.Code = c, .T = t, .Mode = c.AccessMode}
            For Each tf As Field4 In t.Fields
                Dim f As New Field4 With {.Data = d, .Name = tf.Name, .Type = tf.Type, .Length = tf.Length, .Decimals = tf.Decimals, .Offset = tf.Offset}
                d.Fields.Add(f)
                d.FieldHandles.Add(NewHandle(f))
            Next
            d.Tags.AddRange(t.TagDefs)
            d.Tags.ForEach(Sub(tag) d.TagHandles.Add(NewHandle(tag)))
            If d.Tags.Count > 0 Then d.SelTag = d.Tags(0)
            ReDim d.Buf(t.RecLen - 1)
            BlankBuf(d)
            t.Users.Add(d)
            d.Handle = NewHandle(d)
            Return d.Handle
        End SyncLock
    End Function

    Private Shared Function OpenTable(ByVal dbfName As String, ByVal mode As Integer) As Table
        Dim t As New Table With {.Path = dbfName}
        Try
            t.Dbf = New FileStream(dbfName, FileMode.Open, FileAccess.ReadWrite, Share(mode))
            Dim hdr(31) As Byte
            t.Dbf.Read(hdr, 0, 32)
            t.RecCount = BitConverter.ToInt32(hdr, 4)
            t.HeaderLen = BitConverter.ToUInt16(hdr, 8)
            t.RecLen = BitConverter.ToUInt16(hdr, 10)
            Dim desc(t.HeaderLen - 33) As Byte
            t.Dbf.Read(desc, 0, desc.Length)
            Dim offset As Integer = 1
            For i As Integer = 0 To desc.Length \ 32 - 1
                If desc(32 * i) = &HD Then Exit For
                Dim f As New Field4 With {.Name = Encoding.ASCII.GetString(desc, 32 * i, 11).TrimEnd(ChrW(0)), .Type = ChrW(desc(32 * i + 11)),
                                          .Length = desc(32 * i + 16), .Decimals = desc(32 * i + 17), .Offset = offset}
                offset += f.Length
                t.Fields.Add(f)
            Next
            Dim dbtName As String = Path.ChangeExtension(dbfName, ".dbt")
            If t.Fields.Exists(Function(f) f.Type = "M"c) Then t.Dbt = New FileStream(dbtName, FileMode.Open, FileAccess.ReadWrite, Share(mode))
        Catch ex As IOException
            If t.Dbf IsNot Nothing Then t.Dbf.Close()
            Return Nothing
        End Try
        t.TagDefs = TagsOnDisk(dbfName)
        t.TagDefs.ForEach(Sub(tag) t.Index(tag) = New List(Of KeyValuePair(Of String, Integer)))
        ' The index is rebuilt from the records.
        Dim rec(t.RecLen - 1) As Byte
        For r As Integer = 1 To t.RecCount
            ReadRecord(t, r, rec)
            If rec(0) = AscW("*"c) Then Continue For
            For Each tag As Tag4 In t.TagDefs
                t.Index(tag).Add(New KeyValuePair(Of String, Integer)(KeyOf(t.Fields, tag, rec), r))
            Next
        Next
        For Each l As List(Of KeyValuePair(Of String, Integer)) In t.Index.Values
            l.Sort(AddressOf CompareEntries)
        Next
        Return t
    End Function

    Private Shared Function CompareEntries(ByVal a As KeyValuePair(Of String, Integer), ByVal b As KeyValuePair(Of String, Integer)) As Integer
        Dim c As Integer = String.CompareOrdinal(a.Key, b.Key)
        If c = 0 Then c = a.Value.CompareTo(b.Value)
        Return c
    End Function

    ' The tag key: the expression's field, trimmed.
    Private Shared Function KeyOf(ByVal fields As List(Of Field4), ByVal tag As Tag4, ByVal rec() As Byte) As String
        Dim f As Field4 = fields.Find(Function(x) x.Name = tag.Expression)
        Return Enc.GetString(rec, f.Offset, f.Length).TrimEnd
    End Function

    Private Shared Sub ReadRecord(ByVal t As Table, ByVal recNo As Integer, ByVal buf() As Byte)
        t.Dbf.Position = t.HeaderLen + CLng(recNo - 1) * t.RecLen
        t.Dbf.Read(buf, 0, t.RecLen)
    End Sub

    Private Shared Sub BlankBuf(ByVal d As Data4)
        For i As Integer = 0 To d.Buf.Length - 1
            d.Buf(i) = 32
        Next
        d.Memos.Clear()
    End Sub

    ' Writes the changed record buffer (and its memos) back, then re-keys it in the index.
    Private Shared Sub Flush(ByVal d As Data4)
        If Not d.Changed OrElse d.Appending OrElse d.RecNo < 1 OrElse d.RecNo > d.T.RecCount Then Return
        SyncLock d.T
            WriteMemos(d)
            d.T.Dbf.Position = d.T.HeaderLen + CLng(d.RecNo - 1) * d.T.RecLen
            d.T.Dbf.Write(d.Buf, 0, d.T.RecLen)
            For Each l As List(Of KeyValuePair(Of String, Integer)) In d.T.Index.Values
                l.RemoveAll(Function(e) e.Value = d.RecNo)
            Next
            AddToIndex(d)
            WriteHeader(d.T)
        End SyncLock
        d.Changed = False
    End Sub

    Private Shared Sub AddToIndex(ByVal d As Data4)
        For Each tag As Tag4 In d.T.TagDefs
            Dim e As New KeyValuePair(Of String, Integer)(KeyOf(d.Fields, tag, d.Buf), d.RecNo)
            Dim i As Integer = d.T.Index(tag).BinarySearch(e, Comparer(Of KeyValuePair(Of String, Integer)).Create(AddressOf CompareEntries))
            d.T.Index(tag).Insert(If(i < 0, Not i, i), e)
        Next
    End Sub

    Private Shared Sub WriteHeader(ByVal t As Table)
        Dim hdr(7) As Byte
        t.Dbf.Position = 0
        t.Dbf.Read(hdr, 0, 8)
        StampDate(hdr)
        BitConverter.GetBytes(t.RecCount).CopyTo(hdr, 4)
        t.Dbf.Position = 0
        t.Dbf.Write(hdr, 0, 8)
        t.Dbf.Flush()
    End Sub

    ' dBase IV memo: a block run starting FF FF 08 00, then the length including those 8 bytes, then the data.
    ' A memo that fits its old blocks is rewritten there; otherwise it goes to the next free block.
    Private Shared Sub WriteMemos(ByVal d As Data4)
        For Each kv As KeyValuePair(Of Field4, Byte()) In d.Memos
            Dim f As Field4 = kv.Key, data() As Byte = kv.Value
            If data Is Nothing OrElse data.Length = 0 Then
                SetRaw(f, "")
                Continue For
            End If
            Dim dbt As FileStream = d.T.Dbt, head(7) As Byte
            Dim blk As Integer = MemoBlock(f)
            Dim need As Integer = (data.Length + 8 + BlockSize - 1) \ BlockSize
            If blk > 0 Then
                dbt.Position = CLng(blk) * BlockSize
                dbt.Read(head, 0, 8)
                If (BitConverter.ToInt32(head, 4) + BlockSize - 1) \ BlockSize < need Then blk = 0
            End If
            If blk = 0 Then
                dbt.Position = 0
                dbt.Read(head, 0, 4)
                blk = BitConverter.ToInt32(head, 0)
                dbt.Position = 0
                dbt.Write(BitConverter.GetBytes(blk + need), 0, 4)
            End If
            Dim block(need * BlockSize - 1) As Byte
            block(0) = &HFF : block(1) = &HFF : block(2) = 8
            BitConverter.GetBytes(data.Length + 8).CopyTo(block, 4)
            data.CopyTo(block, 8)
            dbt.Position = CLng(blk) * BlockSize
            dbt.Write(block, 0, block.Length)
            dbt.Flush()
            SetRaw(f, blk.ToString.PadLeft(f.Length))
        Next
        d.Memos.Clear()
    End Sub

    Private Shared Function MemoBlock(ByVal f As Field4) As Integer
        Dim blk As Integer = 0
        Integer.TryParse(Raw(f).Trim, blk)
        Return blk
    End Function

    Private Shared Function ReadMemo(ByVal f As Field4) As Byte()
        If f.Data.Memos.ContainsKey(f) Then Return f.Data.Memos(f)
        Dim blk As Integer = MemoBlock(f)
        If blk = 0 Then Return Nothing
        Dim dbt As FileStream = f.Data.T.Dbt, head(7) As Byte
        SyncLock f.Data.T
            dbt.Position = CLng(blk) * BlockSize
            dbt.Read(head, 0, 8)
            Dim data(BitConverter.ToInt32(head, 4) - 9) As Byte
            dbt.Read(data, 0, data.Length)
            Return data
        End SyncLock
    End Function

    Private Shared Function Raw(ByVal f As Field4) As String
        Return Enc.GetString(f.Data.Buf, f.Offset, f.Length)
    End Function

    Private Shared Sub SetRaw(ByVal f As Field4, ByVal s As String)
        Dim b() As Byte = Enc.GetBytes(s.PadRight(f.Length))
        Array.Copy(b, 0, f.Data.Buf, f.Offset, f.Length)
        f.Data.Changed = True
    End Sub

    ' Moves the record pointer (writing the changed record first); 0 is no record, RecCount + 1 is end of file.
    Private Shared Sub GoTo4(ByVal d As Data4, ByVal recNo As Integer)
        Flush(d)
        d.Appending = False
        d.RecNo = recNo
        If recNo >= 1 AndAlso recNo <= d.T.RecCount Then
            SyncLock d.T
                ReadRecord(d.T, recNo, d.Buf)
            End SyncLock
            d.Memos.Clear()
        Else
            BlankBuf(d)
        End If
        d.Changed = False
    End Sub

    Public Shared Function d4close(ByVal data As IntPtr) As Short
        Dim d As Data4 = Obj(Of Data4)(data)
        If d Is Nothing Then Return -1
        Flush(d)
        SyncLock Tables
            d4unlock(data)
            d.T.Users.Remove(d)
            If d.T.Users.Count = 0 Then
                d.T.Dbf.Close()
                If d.T.Dbt IsNot Nothing Then d.T.Dbt.Close()
                Tables.Remove(d.T.Path)
            End If
        End SyncLock
        For Each h As IntPtr In d.FieldHandles.Concat(d.TagHandles)
            GCHandle.FromIntPtr(h).Free()
        Next
        GCHandle.FromIntPtr(data).Free()
        Return 0
    End Function

    Public Shared Function d4tag(ByVal data As IntPtr, ByVal name As String) As IntPtr
        Dim d As Data4 = Obj(Of Data4)(data)
        ' An unknown tag name gives IntPtr.Zero silently here, whereas CodeBase by default also
        ' raises its tag-name error unless code4errTagName is turned off.
        Dim i As Integer = d.Tags.FindIndex(Function(t) t.Name = UCase(name))
        Return If(i < 0, IntPtr.Zero, d.TagHandles(i))
    End Function

    Public Shared Sub d4tagSelect(ByVal data As IntPtr, ByVal tag As IntPtr)
        Obj(Of Data4)(data).SelTag = Obj(Of Tag4)(tag)
    End Sub

    ' Positions on the first record whose trimmed key equals the search key (0), else on the next key (r4after) or end of file (r4eof).
    Public Shared Function d4seek(ByVal data As IntPtr, ByVal key As String) As Short
        Dim d As Data4 = Obj(Of Data4)(data)
        Flush(d)
        ' Only a key equal to the whole trimmed stored key counts as found. Seeking "Plan" when
        ' the stored key is "Plan.dwg" gives r4after here, whereas CodeBase treats a character
        ' search key shorter than the tag key as a partial match and returns 0.
        Dim i As Integer = d.T.Index(d.SelTag).FindIndex(Function(e) String.CompareOrdinal(e.Key, key.TrimEnd) >= 0)
        Return SeekTo(d, i, key)
    End Function

    ' The next record under the same key when the current record has it; otherwise a d4seek.
    Public Shared Function d4seekNext(ByVal data As IntPtr, ByVal key As String) As Short
        Dim d As Data4 = Obj(Of Data4)(data)
        Flush(d)
        Dim idx As List(Of KeyValuePair(Of String, Integer)) = d.T.Index(d.SelTag)
        Dim i As Integer = idx.FindIndex(Function(e) e.Value = d.RecNo)
        If i < 0 OrElse idx(i).Key <> key.TrimEnd Then Return d4seek(data, key)
        Return SeekTo(d, If(i + 1 < idx.Count, i + 1, -1), key)
    End Function

    Private Shared Function SeekTo(ByVal d As Data4, ByVal i As Integer, ByVal key As String) As Short
        If i < 0 Then
            GoTo4(d, d.T.RecCount + 1)
            Return r4eof
        End If
        Dim e As KeyValuePair(Of String, Integer) = d.T.Index(d.SelTag)(i)
        GoTo4(d, e.Value)
        Return If(e.Key = key.TrimEnd, 0S, r4after)
    End Function

    Public Shared Function d4recCount(ByVal data As IntPtr) As Integer
        Return Obj(Of Data4)(data).T.RecCount
    End Function

    Public Shared Function d4recNo(ByVal data As IntPtr) As Integer
        Return Obj(Of Data4)(data).RecNo
    End Function

    ' A record locked by another handle in the process is retried code4lockAttempts times (-1: until free), then r4locked.
    Public Shared Function d4lock(ByVal data As IntPtr, ByVal recNo As Integer) As Short
        Dim d As Data4 = Obj(Of Data4)(data)
        Dim tries As Integer = d.Code.LockAttempts
        Do
            SyncLock d.T
                Dim owner As Data4 = Nothing
                If Not d.T.Locks.TryGetValue(recNo, owner) OrElse owner Is d Then
                    d.T.Locks(recNo) = d
                    Return 0
                End If
            End SyncLock
            If tries > 0 Then tries -= 1
            If tries = 0 Then Return r4locked
            Threading.Thread.Sleep(100)
        Loop
    End Function

    Public Shared Function d4unlock(ByVal data As IntPtr) As Short
        Dim d As Data4 = Obj(Of Data4)(data)
        Flush(d)
        SyncLock d.T
            For Each r As Integer In New List(Of Integer)(d.T.Locks.Keys)
                If d.T.Locks(r) Is d Then d.T.Locks.Remove(r)
            Next
        End SyncLock
        Return 0
    End Function

    ' The buffer keeps the current record's values for the new one; memo entries are copied only when useMemoEntries is set.
    Public Shared Function d4appendStart(ByVal data As IntPtr, ByVal useMemoEntries As Short) As Short
        Dim d As Data4 = Obj(Of Data4)(data)
        Flush(d)
        For Each f As Field4 In d.Fields
            If f.Type = "M"c Then
                Dim m() As Byte = If(useMemoEntries <> 0, ReadMemo(f), Nothing)
                SetRaw(f, "")
                d.Memos(f) = m
            End If
        Next
        d.Appending = True
        Return 0
    End Function

    Public Shared Function d4blank(ByVal data As IntPtr) As Short
        Dim d As Data4 = Obj(Of Data4)(data)
        BlankBuf(d)
        d.Changed = True
        Return 0
    End Function

    Public Shared Function d4append(ByVal data As IntPtr) As Short
        Dim d As Data4 = Obj(Of Data4)(data)
        If Not d.Appending Then Return -1
        SyncLock d.T
            d.T.RecCount += 1
            d.RecNo = d.T.RecCount
            d.Appending = False
            d.Buf(0) = 32
            WriteMemos(d)
            d.T.Dbf.Position = d.T.HeaderLen + CLng(d.RecNo - 1) * d.T.RecLen
            d.T.Dbf.Write(d.Buf, 0, d.T.RecLen)
            d.T.Dbf.WriteByte(&H1A)
            AddToIndex(d)
            WriteHeader(d.T)
        End SyncLock
        d.Changed = False
        Return 0
    End Function

    Public Shared Function d4field(ByVal data As IntPtr, ByVal name As String) As IntPtr
        Dim d As Data4 = Obj(Of Data4)(data)
        ' An unknown field name gives IntPtr.Zero silently here, whereas CodeBase by default also
        ' raises its field-name error unless code4errFieldName is turned off.
        Dim i As Integer = d.Fields.FindIndex(Function(f) f.Name = UCase(name))
        Return If(i < 0, IntPtr.Zero, d.FieldHandles(i))
    End Function

    Public Shared Function f4str(ByVal field As IntPtr) As String
        Return Raw(Obj(Of Field4)(field))
    End Function

    ' Character fields are left-justified, numeric fields right-justified; a number too wide is filled with asterisks.
    Public Shared Function f4assign(ByVal field As IntPtr, ByVal value As String) As Short
        Dim f As Field4 = Obj(Of Field4)(field)
        If value Is Nothing Then value = ""
        If f.Type = "N"c Then
            value = value.Trim
            If value.Length > f.Length Then value = New String("*"c, f.Length)
            value = value.PadLeft(f.Length)
        ElseIf value.Length > f.Length Then
            value = value.Substring(0, f.Length)
        End If
        SetRaw(f, value)
        Return 0
    End Function

    Public Shared Function f4assignLong(ByVal field As IntPtr, ByVal value As Integer) As Short
        Return f4assign(field, value.ToString)
    End Function

    Public Shared Function f4long(ByVal field As IntPtr) As Integer
        Dim v As Integer = 0
        Integer.TryParse(Raw(Obj(Of Field4)(field)).Trim, v)
        Return v
    End Function

    Public Shared Function f4int(ByVal field As IntPtr) As Integer
        Return f4long(field)
    End Function

    Public Shared Function f4memoAssign(ByVal field As IntPtr, ByVal value As String) As Short
        Return f4memoAssignBinary(field, Enc.GetBytes(If(value, "")))
    End Function

    Public Shared Function f4memoAssignBinary(ByVal field As IntPtr, ByVal value() As Byte) As Short
        Dim f As Field4 = Obj(Of Field4)(field)
        f.Data.Memos(f) = value
        f.Data.Changed = True
        Return 0
    End Function

    Public Shared Function f4memoStr(ByVal field As IntPtr) As String
        Dim m() As Byte = ReadMemo(Obj(Of Field4)(field))
        Return If(m Is Nothing, "", Enc.GetString(m))
    End Function

    ' An empty memo answers Nothing.
    Public Shared Function f4memoBinary(ByVal field As IntPtr) As Byte()
        Dim m() As Byte = ReadMemo(Obj(Of Field4)(field))
        If m IsNot Nothing AndAlso m.Length = 0 Then Return Nothing
        Return m
    End Function
End Class
