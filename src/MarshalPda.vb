#Region "Option Statements"
Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"

Imports System
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.ComponentModel
#End Region

''' -----------------------------------------------------------------------------
''' <summary>
''' Helpers for allocating, reallocating and freeing unmanaged memory
''' through the LocalAlloc family of functions.
''' </summary>
''' -----------------------------------------------------------------------------
Public NotInheritable Class MarshalPda

    ''' <summary>
    ''' The constructor is private because the class only exposes shared members.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Wrappers for Win32 Memory Functions"

    Private Class WinApi


        Public Const LMEM_FIXED As Long = &H0
        Public Const LMEM_MOVEABLE As Long = &H2
        Public Const LMEM_ZEROINIT As Long = &H40
        ''' <summary>
        ''' LPTR is LMEM_FIXED Or LMEM_ZEROINIT; since LMEM_FIXED is 0, it has the same value as
        ''' LMEM_ZEROINIT.
        ''' </summary>
        Public Const LPTR As Long = &H40


        ''' <summary>
        ''' A VB Declare sets SetLastError, so Marshal.GetLastWin32Error reports the failure of
        ''' the most recent of these calls.
        ''' </summary>
        Public Declare Function LocalAlloc Lib "coredll.dll" (ByVal uFlags As Integer, ByVal uBytes As Integer) As IntPtr
        Public Declare Function LocalFree Lib "coredll.dll" (ByVal hMem As IntPtr) As IntPtr
        Public Declare Function LocalReAlloc Lib "coredll.dll" (ByVal hMem As IntPtr, _
                                            ByVal uBytes As Integer, ByVal fuFlags As Integer) As IntPtr

        Private Sub New()
        End Sub

    End Class

#End Region 'Wrappers for Win32 Memory Functions

#Region "AllocHLocal"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Allocates a zero-initialised block of memory from the unmanaged memory of the process using LocalAlloc
    ''' </summary>
    ''' <param name="cb">
    ''' The number of bytes in memory required.
    ''' </param>
    ''' <returns>
    ''' The handle of the newly allocated memory object, or zero if the allocation failed.
    ''' </returns>
    ''' -----------------------------------------------------------------------------
    Public Shared Function AllocHLocal(ByVal cb As Integer) As IntPtr

        Dim hlocal As IntPtr

        ' Any exception from the call is swallowed and hlocal keeps its default IntPtr.Zero,
        ' so callers must test for zero.
        Try
            ' Without LMEM_MOVEABLE the block is fixed, so the returned handle is a usable
            ' pointer. StringToHLocalUni copies straight into it.
            hlocal = WinApi.LocalAlloc(WinApi.LMEM_ZEROINIT, cb)
        Catch e As Exception
        End Try

        Return hlocal

    End Function

#End Region 'AllocHLocal

#Region "FreeHLocal"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Frees the unmanaged memory of the process using LocalFree
    ''' </summary>
    ''' <param name="hlocal">
    ''' The handle of the memory for the unmanaged memory of the process
    ''' </param>
    ''' -----------------------------------------------------------------------------
    Public Shared Sub FreeHLocal(ByVal hlocal As IntPtr)
        ' A zero handle is ignored.
        If hlocal.ToInt32() <> 0 Then
            ' LocalFree returns zero on success and the handle on failure, so a non-zero
            ' result throws with the last Win32 error.
            If WinApi.LocalFree(hlocal).ToInt32() <> 0 Then
                Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error)
            Else
                hlocal = IntPtr.Zero
            End If
        End If

    End Sub

#End Region 'FreeHLocal

#Region "StringToHLocalUni"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Copies the contents of a managed String object as Unicode characters into 
    ''' unmanaged memory.
    ''' </summary>
    '''  <param name="s">The managed string to be copied. </param>
    ''' <returns>The address, in unmanaged memory, to where s was copied, or IntPtr.Zero if s is a null reference</returns>
    ''' -----------------------------------------------------------------------------
    Public Shared Function StringToHLocalUni(ByVal s As String) As IntPtr

        If Not s Is Nothing Then
            Dim hlocal As System.IntPtr
            Dim nchars As Integer = s.Length, nbytes As Integer
            ' Allocates two bytes per UTF-16 character plus two for the terminator, so "abc"
            ' needs 8 bytes. The zero-initialised block supplies the terminator, so only the
            ' characters are copied. Free the result with FreeHLocal.
            nbytes = (1 + nchars) * 2
            'Allocate some memory from the unmanaged memory of the process by using LocalAlloc
            hlocal = AllocHLocal(nbytes)
            If hlocal.ToInt32() = 0 Then
                Throw New System.OutOfMemoryException()
            End If
            Marshal.Copy(s.ToCharArray(), 0, hlocal, s.Length)
            Return hlocal
        Else
            Return System.IntPtr.Zero
        End If

    End Function

#End Region 'StringToHLocalUni

#Region "IntToHLocalUni"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Allocates zero-initialised unmanaged memory sized for an Int32 value.
    ''' </summary>
    ''' <param name="s">The 32-bit integer the memory is sized for.</param>
    ''' <returns>The address of the allocated unmanaged memory, or IntPtr.Zero if s is zero</returns>
    ''' -----------------------------------------------------------------------------
    Public Shared Function IntToHLocalUni(ByVal s As Integer) As IntPtr

        If Not s = 0 Then
            Dim hlocal As System.IntPtr
            ' Marshal.SizeOf on an Integer is 4, so the string formula gives (1 + 4) * 2 = 10
            ' bytes. The value of s is never written; it only decides whether to allocate, and
            ' 0 returns IntPtr.Zero.
            Dim nchars As Integer = Marshal.SizeOf(s), nbytes As Integer
            nbytes = (1 + nchars) * 2
            'Allocate some memory from the unmanaged memory of the process by using LocalAlloc
            hlocal = AllocHLocal(nbytes)
            If hlocal.ToInt32() = 0 Then
                Throw New System.OutOfMemoryException()
            End If

            Return hlocal
        Else
            Return System.IntPtr.Zero
        End If

    End Function

#End Region

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Changes the size of the specified block of allocated memory. 
    ''' </summary>
    ''' <param name="pv">A pointer to the block of memory to reallocate.</param>
    ''' <param name="cb">The new size of the memory block, in bytes. </param>
    ''' <returns>The address, in unmanaged memory, of the reallocated memory.</returns>
    ''' <remarks>The memory contents are unchanged to the lesser of the new and old sizes.</remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Function ReAllocHLocal(ByVal pv As IntPtr, ByVal cb As Integer) As IntPtr
        Dim hlocal As System.IntPtr
        ' LMEM_MOVEABLE lets the block move, so callers must use the returned address. On
        ' failure this throws and the block at pv is left as it was.
        hlocal = WinApi.LocalReAlloc(pv, cb, WinApi.LMEM_MOVEABLE)
        If hlocal.ToInt32() = 0 Then
            Throw New System.OutOfMemoryException()
        End If
        Return hlocal
    End Function

End Class
