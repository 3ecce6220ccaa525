Option Strict On
Option Explicit On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' State shared between the import class and the two parsers: fileSBX holds the file lines and
''' listSBX the parsed objects.
''' </summary>
Module Common
    Private Const Version As String = "0.0.01"

    Friend Const TWO_PI As Double = 2 * Math.PI
    Friend Const DEG2RAD As Double = Math.PI / 180  '0,0174532925199432957692222222222
    Friend Const RAD2DEG As Double = 180 / Math.PI  '57.2957795130823208767981548141052

    Friend Const FT2M As Double = 0.304801
    Friend Const M2FT As Double = 3.28083

    ' This value is valid only at the equator!!!
    Friend Const DEG2M As Double = 111130.55555555556
    ''' <summary>
    ''' The Lat and Lon values differ: 111130.56 m per degree of latitude against 111319.44 per
    ''' degree of longitude at the equator. M2DEG below is 1 / 111130.56.
    ''' </summary>
    Friend Const DEG2M_Lat As Double = 111130.55555555556
    Friend Const DEG2M_Lon As Double = 111319.44444444444

    ' In my past I have always used M2DEG as 1/111320 which is not exactly correct
    '  This value is valid only at the equator
    Friend Const M2DEG As Double = 0.000008998425275576774

    '  This value is valid only at the equator
    Friend Const RAD2M As Double = 6367311.808277457
    ''' <summary>
    ''' Equals the per-degree value times 180 / pi, e.g. 111130.56 * 57.29578 = 6367311.8.
    ''' </summary>
    Friend Const RAD2M_Lat As Double = 6367311.808277457
    Friend Const RAD2M_Lon As Double = 6378134.344407706

    ' In my past I have always used M2RAD as 1/6378135 which is exactly opposite of the more correct RAD2M
    '  This value is valid only at the equator
    Friend Const M2RAD As Double = 0.00000015705214855349278

    '  These constants are valid only at the equator!
    Friend Const DEG2FT As Double = 364600.46058333333
    ''' <summary>
    ''' Reciprocal of DEG2FT, which is DEG2M * M2FT (111130.56 * 3.28083 = 364600.5).
    ''' </summary>
    Friend Const FT2DEG As Double = 0.0000027427282960643416

    Friend Const RAD2FT As Double = 20890067.59995093
    Friend Const FT2RAD As Double = 0.0000000478696392539366

    Friend Const DEG2NM As Double = 60.0
    Friend Const NM2DEG As Double = 0.016666666666666666

    ''' <summary>
    ''' One sixtieth of DEG2M: 111130.56 / 60 = 1852.18.
    ''' </summary>
    Friend Const NM2M As Double = 1852.175925925926
    Friend Const M2NM As Double = 0.0005399055165346063

    Friend Const NM2FT As Double = 6076.674343055556
    Friend Const FT2NM As Double = 0.00016456369776386047

    '--------------------------------------------------------------------------------
    ' Constants for sbxlistviev index values
    '--------------------------------------------------------------------------------
    '

    Friend Const SBX_TYPE As Integer = 0
    Friend Const SBX_GUID As Integer = 1
    Friend Const SBX_SUBTYPE As Integer = 2
    Friend Const SBX_MODIFIER As Integer = 3
    Friend Const SBX_LAYER As Integer = 4
    Friend Const SBX_NAME As Integer = 5
    Friend Const SBX_NUMPOINTS As Integer = 6
    ''' <summary>
    ''' Count of fixed fields. Point entries start at this index, so an object with n points has 7 +
    ''' n entries.
    ''' </summary>
    Friend Const SBX_TOPFIELDS As Integer = 7
    '
    Friend fileSBX As New List(Of String)
    ''' <summary>
    ''' Filled by the parsers and cleared after each import.
    ''' </summary>
    Friend listSBX As New List(Of sbxItem)
    '
    Friend data(-1) As String
    '
    ' Object Deep Copy
    ' Requires object references
    '   System.IO
    '   System.Runtime.Serialization
    '   System.Runtime.Serialization.Formats.Binary
    '
    '  A deep copy is a copy of the object and objects holds in that object
    '  It is recursive in nature and necessiates that each object being copied is also serializable
    '
    ' To deep copy to the same object:
    '    object = Deep_Copy(object)
    Friend Function DeepCopy_Object(ByVal obj As Object) As Object
        ' Every object reached from obj must be serializable; sbxItem and sbxPoint are marked so.
        ' The stream grows past 1000 bytes as needed.
        Dim ms As New MemoryStream(1000) ' preallocate byte buffer
        Dim bf As New BinaryFormatter()
        Dim objCopy As Object
        bf.Serialize(ms, obj)
        ' Serialize leaves the position at the end, so without rewinding Deserialize would find no
        ' data.
        ms.Seek(0, SeekOrigin.Begin) ' reset
        objCopy = bf.Deserialize(ms)
        ms.Close()
        Return objCopy
    End Function

    <Serializable()>
    Friend Class sbxPoint
        Implements ICloneable
        Implements IDisposable
        '
        Friend Lat As String = String.Empty
        Friend Lon As String = String.Empty
        Friend Alt As String = String.Empty
        Friend width As String = String.Empty
        '
        Friend Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
        '
        Friend Function DeepCopy() As sbxPoint
            Return CType(DeepCopy_Object(Me), sbxPoint)
        End Function
        '
        Friend Overloads Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub 'Dispose
    End Class
    '
    <Serializable()>
    Friend Class sbxItem
        Implements ICloneable
        Implements IDisposable
        '
        Friend Type As String = String.Empty
        Friend Subtype As String = String.Empty
        Friend Modifier As String = String.Empty
        Friend Layer As String = String.Empty
        Friend Guid As String = String.Empty
        Friend Name As String = String.Empty
        '
        Friend Points As New List(Of sbxPoint)

        Friend Function Clone() As Object Implements ICloneable.Clone
            ' Shallow copy: the clone shares the same Points list with the original.
            Return Me.MemberwiseClone
        End Function

        Friend Function DeepCopy() As sbxItem
            Return CType(DeepCopy_Object(Me), sbxItem)
        End Function

        Friend Overloads Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub 'Dispose
    End Class
    '
End Module
