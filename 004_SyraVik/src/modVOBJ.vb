' Keeps a shared registry of collHandler records in coll_hVOBJ, with one keyed Collection per
' three-byte object address. The OBJ_ methods take the three bytes directly, while the SOBJ_
' methods parse them from the first six hex characters of a string. Both sets lock the same array,
' so calls to them can be mixed across threads. fNameOBJ separately assembles name fragments in a
' byte buffer that the caller keeps.
Imports System.Runtime.InteropServices

Public Module modVOBJ
    ' PKT=23 range 01000100-04000500 messages 68 or 101-102 dimensions 4-20
    ' =F####EbtttDbhh(hh)vvvvvvvv
    Public CHAR_DIVIDE As Char = Chr(&H95)

    ''' <summary>
    ''' Valid indices are 0-4, 0-255 and 0-128. A cell stays Nothing until an add creates it, and no
    ''' method here sets it back to Nothing.
    ''' </summary>
    Friend coll_hVOBJ(4, 255, 128) As Collection  ' no 0x00 , node number 01...7F

    Friend Function intVOBJ(ByRef _sobj As String) As UInt32
        ' Each hex pair is packed from high to low, so "01A305" gives (1<<16) + (&HA3<<8) + 5 =
        ' 107269. A non-hex pair makes CInt throw.
        Return (CInt("&H" & Mid(_sobj, 1, 2)) << 16) + (CInt("&H" & Mid(_sobj, 3, 2)) << 8) + CInt("&H" & Mid(_sobj, 5, 2))
    End Function

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Friend Structure collHandler
        Dim handler As IntPtr       ' pointer to type - Requestor record
        Dim index As Integer
        Dim extra As Int32
    End Structure

    ' ·°±COBJ±_sobj±°±_key±°®_hndl¯
    Friend Function OBJ_collHandler(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _obj As Byte, ByVal _key As String) As collHandler
        SyncLock coll_hVOBJ
            If coll_hVOBJ(_can, _nnd, _obj) IsNot Nothing Then
                If coll_hVOBJ(_can, _nnd, _obj).Contains(_key) Then
                    Dim _o As Object = coll_hVOBJ(_can, _nnd, _obj)(_key)
                    ' A missing cell, a missing key or a Nothing item all return an all-zero
                    ' record, so callers cannot tell absence from a stored zero record.
                    Return If(_o Is Nothing, New collHandler, _o)
                End If
            End If
        End SyncLock
        Return New collHandler
    End Function

    ''' <summary>
    ''' A copy of a cell's records, taken under the lock, so that SendMessage is called after it:
    ''' the window's thread may be waiting for the lock while SendMessage waits for that thread.
    ''' </summary>
    Friend Function OBJ_Handlers(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _obj As Byte) As collHandler()
        SyncLock coll_hVOBJ
            If coll_hVOBJ(_can, _nnd, _obj) Is Nothing Then Return {}
            ' Cast unboxes the items into a new array, so later adds or removes do not affect the
            ' result.
            Return coll_hVOBJ(_can, _nnd, _obj).Cast(Of collHandler).ToArray
        End SyncLock
    End Function

    Friend Sub OBJ_AddHandle(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _obj As Byte, ByVal _key As String, ByVal _hndl As collHandler)
        SyncLock coll_hVOBJ
            ' A Nothing key is ignored. A key already in the cell makes Collection.Add throw, and
            ' the lock is still released.
            If _key IsNot Nothing Then
                If coll_hVOBJ(_can, _nnd, _obj) Is Nothing Then coll_hVOBJ(_can, _nnd, _obj) = New Collection
                coll_hVOBJ(_can, _nnd, _obj).Add(_hndl, _key)
            End If
        End SyncLock
    End Sub

    Friend Sub OBJ_RemoveHandle(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _obj As Byte, ByVal _key As String)
        SyncLock coll_hVOBJ
            If _key IsNot Nothing Then
                If coll_hVOBJ(_can, _nnd, _obj) IsNot Nothing Then
                    Try         ' just in case
                        ' Remove throws when the key is absent, and that exception is swallowed,
                        ' so removing the same key twice does no harm.
                        coll_hVOBJ(_can, _nnd, _obj).Remove(_key)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End SyncLock
    End Sub

    Friend Sub OBJ_UpdateHandle(ByVal _can As Byte, ByVal _nnd As Byte, ByVal _obj As Byte, ByVal _key As String, ByVal _hndl As collHandler)
        SyncLock coll_hVOBJ
            If _key IsNot Nothing Then
                If coll_hVOBJ(_can, _nnd, _obj) IsNot Nothing Then
                    ' An existing key is replaced but never inserted. Remove followed by Add moves
                    ' the key to the end of the order that OBJ_Handlers returns.
                    If coll_hVOBJ(_can, _nnd, _obj).Contains(_key) Then
                        coll_hVOBJ(_can, _nnd, _obj).Remove(_key)
                        coll_hVOBJ(_can, _nnd, _obj).Add(_hndl, _key)
                    End If
                End If
            End If
        End SyncLock
    End Sub

    ' ·°±COBJ±_sobj±°±_key±°®_hndl¯
    Friend Function SOBJ_collHandler(ByVal _sobj As String, ByVal _key As String) As collHandler
        ' "020A1F" gives the indices 2, 10 and 31. A first pair above 04 or a third pair above 80
        ' falls outside the array, and indexing it throws.
        Dim _can As Integer = CInt("&H" & Mid(_sobj, 1, 2))
        Dim _nnd As Integer = CInt("&H" & Mid(_sobj, 3, 2))
        Dim _obj As Integer = CInt("&H" & Mid(_sobj, 5, 2))
        SyncLock coll_hVOBJ
            If coll_hVOBJ(_can, _nnd, _obj) IsNot Nothing Then
                If coll_hVOBJ(_can, _nnd, _obj).Contains(_key) Then
                    Dim _o As Object = coll_hVOBJ(_can, _nnd, _obj)(_key)
                    Return If(_o Is Nothing, New collHandler, _o)
                End If
            End If
        End SyncLock
        Return New collHandler
    End Function

    Friend Sub SOBJ_AddHandle(ByVal _sobj As String, ByVal _key As String, ByVal _hndl As collHandler)
        Dim _can As Integer = CInt("&H" & Mid(_sobj, 1, 2))
        Dim _nnd As Integer = CInt("&H" & Mid(_sobj, 3, 2))
        Dim _obj As Integer = CInt("&H" & Mid(_sobj, 5, 2))
        SyncLock coll_hVOBJ
            If coll_hVOBJ(_can, _nnd, _obj) Is Nothing Then coll_hVOBJ(_can, _nnd, _obj) = New Collection
            coll_hVOBJ(_can, _nnd, _obj).Add(_hndl, _key)
        End SyncLock
    End Sub

    Friend Sub SOBJ_RemoveHandle(ByVal _sobj As String, ByVal _key As String)
        Dim _can As Integer = CInt("&H" & Mid(_sobj, 1, 2))
        Dim _nnd As Integer = CInt("&H" & Mid(_sobj, 3, 2))
        Dim _obj As Integer = CInt("&H" & Mid(_sobj, 5, 2))
        SyncLock coll_hVOBJ
            If coll_hVOBJ(_can, _nnd, _obj) IsNot Nothing Then
                Try         ' just in case
                    coll_hVOBJ(_can, _nnd, _obj).Remove(_key)
                Catch ex As Exception
                End Try
            End If
        End SyncLock
    End Sub

    Friend Sub SOBJ_UpdateHandle(ByVal _sobj As String, ByVal _key As String, ByVal _hndl As collHandler)
        Dim _can As Integer = CInt("&H" & Mid(_sobj, 1, 2))
        Dim _nnd As Integer = CInt("&H" & Mid(_sobj, 3, 2))
        Dim _obj As Integer = CInt("&H" & Mid(_sobj, 5, 2))
        SyncLock coll_hVOBJ
            If coll_hVOBJ(_can, _nnd, _obj) IsNot Nothing Then
                If coll_hVOBJ(_can, _nnd, _obj).Contains(_key) Then
                    coll_hVOBJ(_can, _nnd, _obj).Remove(_key)
                    coll_hVOBJ(_can, _nnd, _obj).Add(_hndl, _key)
                End If
            End If
        End SyncLock
    End Sub

    Public Function fTitleVOBJ(ByRef _sobj As String) As String
        ' Only the second and third pairs are used, so "020A1F" becomes "#0A(1F) ".
        Return "#" & Mid(_sobj, 3, 2) & "(" & Mid(_sobj, 5, 2) & ") "
    End Function

    Public Function fNameOBJ(ByRef _arr() As Byte, ByRef _name() As Byte) As String
        ' _arr(1) is the offset in _name where the bytes from _arr(2) through _arr(UBound(_arr) -
        ' 2) are written.
        Dim _starts As Byte = _arr(1)
        Dim s As String = ""
        Dim _i As Integer = 2
        Dim _ends As Integer = UBound(_arr) - 1       ' split last byte before all wirtten
        ' With UBound(_arr) = 7 and _starts = 4, _ends is 6, and _len becomes Max(6, 7) = 7, which
        ' is the last index written.
        Dim _len As Integer = _starts + (_ends >> 1) - 1
        If _ends > 2 Then _len = Math.Max(_len, _starts + _ends - 3)

        ' Because _name is passed ByRef, the caller receives the grown array. The buffer never
        ' shrinks, so bytes from earlier fragments are kept.
        If _len > UBound(_name) Then ReDim Preserve _name(_len)

        _len = _starts
        While (_i < _ends)
            _name(_len) = _arr(_i)
            _len += 1
            _i += 1
        End While

        ' The result stays Nothing while the last slot is nonzero. After that, each earlier byte
        ' becomes one character through Chr, and a one-slot buffer gives a single space.
        _len = UBound(_name)
        If _name(_len) = 0 Then
            If _len = 0 Then
                s = " "
            Else
                _i = 0
                While (_i < _len)
                    s &= Chr(_name(_i))
                    _i += 1
                End While
            End If
            Return s
        End If

        Return Nothing
    End Function

End Module
