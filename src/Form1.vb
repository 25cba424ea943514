' Converts a text model made of Ldraw lines into a Wavefront OBJ file, and provides a form that
' picks the files, the library folder, the scale and the face options and keeps them between
' sessions. command1 runs ConvertObj on a worker thread. ConvertObj opens the input and output and
' passes the input to ParentPart. ParentPart writes the faces found at the top level; for each
' type 1 line it resolves the named file with Findpart and descends into SubPart, which recurses
' the same way for nested references. The nesting lives in shared arrays indexed by CurrentFile:
' oReadArray holds the open readers, PartScalePrev holds the referencing lines whose fields carry
' each placement, and PrevColor holds the colour that 16 and 24 resolve to. Every face goes
' through the one Writer, with Vorder numbering vertices from 1, and quadrilateral corners may
' first be reordered by RemoveBowtie1 or RemoveBowtie2 through SegmentsCross.
Option Strict Off
Option Explicit On
Imports System.IO.File
Imports System.IO
Imports VB = Microsoft.VisualBasic
Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resized together with oReadArray whenever the nesting depth changes, so both arrays keep the
    ''' same upper bound.
    ''' </summary>
    Dim oFileArray(1) As System.IO.File
    Dim oFileW As System.IO.File
    ''' <summary>
    ''' Stack of open readers. Slot 0 is the input file and slot CurrentFile is the file being read
    ''' now. Each type 1 line grows the array by one before descending and shrinks it after, and the
    ''' shrinking ReDim Preserve drops the inner slot.
    ''' </summary>
    Dim oReadArray(1) As StreamReader
    ''' <summary>
    ''' The single output stream. ConvertObj creates and closes it, and ParentPart and SubPart
    ''' append to it at whatever depth they are reading.
    ''' </summary>
    Dim Writer As StreamWriter
    Dim strtemp As String
    ''' <summary>
    ''' Name of the last g line written. A new g line goes out only when LayerVar differs from it,
    ''' so consecutive faces with the same name share one g line.
    ''' </summary>
    Dim OldLayerVar
    ''' <summary>
    ''' OBJ index of the next vertex to be written. ConvertObj starts it at 1 because OBJ numbers
    ''' vertices from 1. Every face writes its own vertices and then adds 3 or 4, so each f line
    ''' refers to the vertices written just before it.
    ''' </summary>
    Dim Vorder As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Reorders the four corners held in ValXWrite1 to ValZWrite4 so that the loop 1-2-3-4 does not
    ''' cross itself. It projects the corners onto the ZY, XY and XZ planes and scores each plane by
    ''' the sum of the squared lengths of its four edges. Crossings are tested only in the
    ''' best-scoring plane. The caller loads the shared corner values before the call and writes
    ''' them out afterwards.
    ''' </summary>
    Sub RemoveBowtie1()

        Dim Side1 As Object
        Dim Side2 As Object
        Dim Side3 As Object
        Dim Side4 As Object
        Dim SumZY As Object
        Dim SumXY As Object
        Dim SumXZ As Object
        Dim TempVar As Object
        Dim SepVar11 As Object
        Dim SepVar12 As Object
        Dim SepVar21 As Object
        Dim SepVar22 As Object
        Dim SepVar31 As Object
        Dim SepVar32 As Object
        Dim SepVar41 As Object
        Dim SepVar42 As Object

        'bowtie check

        SepVar11 = ValZWrite1
        SepVar12 = ValYWrite1
        SepVar21 = ValZWrite2
        SepVar22 = ValYWrite2
        SepVar31 = ValZWrite3
        SepVar32 = ValYWrite3
        SepVar41 = ValZWrite4
        SepVar42 = ValYWrite4
        ' Squared lengths of the edges 4-1, 1-2, 2-3 and 3-4 in this projection. Squares suffice
        ' because only the sums are compared.
        Side1 = (SepVar41 - SepVar11) ^ 2 + (SepVar42 - SepVar12) ^ 2
        Side2 = (SepVar11 - SepVar21) ^ 2 + (SepVar12 - SepVar22) ^ 2
        Side3 = (SepVar21 - SepVar31) ^ 2 + (SepVar22 - SepVar32) ^ 2
        Side4 = (SepVar31 - SepVar41) ^ 2 + (SepVar32 - SepVar42) ^ 2
        ' An edge whose squared length is below 0.0001 in this plane becomes -100, which pulls the
        ' plane's sum down. For example, the corners (0,0,0), (1,0,0), (1,1,0), (0,1,0) give a ZY
        ' sum of 1 - 100 + 1 - 100 = -198, an XZ sum of -198 and an XY sum of 4, so XY is chosen.
        If Side1 < (0.0001) Then Side1 = -100
        If Side2 < (0.0001) Then Side2 = -100
        If Side3 < (0.0001) Then Side3 = -100
        If Side4 < (0.0001) Then Side4 = -100
        SumZY = (Side1 + Side2 + Side3 + Side4)

        SepVar11 = ValXWrite1
        SepVar12 = ValYWrite1
        SepVar21 = ValXWrite2
        SepVar22 = ValYWrite2
        SepVar31 = ValXWrite3
        SepVar32 = ValYWrite3
        SepVar41 = ValXWrite4
        SepVar42 = ValYWrite4
        Side1 = (SepVar41 - SepVar11) ^ 2 + (SepVar42 - SepVar12) ^ 2
        Side2 = (SepVar11 - SepVar21) ^ 2 + (SepVar12 - SepVar22) ^ 2
        Side3 = (SepVar21 - SepVar31) ^ 2 + (SepVar22 - SepVar32) ^ 2
        Side4 = (SepVar31 - SepVar41) ^ 2 + (SepVar32 - SepVar42) ^ 2
        If Side1 < (0.0001) Then Side1 = -100
        If Side2 < (0.0001) Then Side2 = -100
        If Side3 < (0.0001) Then Side3 = -100
        If Side4 < (0.0001) Then Side4 = -100
        SumXY = (Side1 + Side2 + Side3 + Side4)

        SepVar11 = ValXWrite1
        SepVar12 = ValZWrite1
        SepVar21 = ValXWrite2
        SepVar22 = ValZWrite2
        SepVar31 = ValXWrite3
        SepVar32 = ValZWrite3
        SepVar41 = ValXWrite4
        SepVar42 = ValZWrite4
        Side1 = (SepVar41 - SepVar11) ^ 2 + (SepVar42 - SepVar12) ^ 2
        Side2 = (SepVar11 - SepVar21) ^ 2 + (SepVar12 - SepVar22) ^ 2
        Side3 = (SepVar21 - SepVar31) ^ 2 + (SepVar22 - SepVar32) ^ 2
        Side4 = (SepVar31 - SepVar41) ^ 2 + (SepVar32 - SepVar42) ^ 2
        If Side1 < (0.0001) Then Side1 = -100
        If Side2 < (0.0001) Then Side2 = -100
        If Side3 < (0.0001) Then Side3 = -100
        If Side4 < (0.0001) Then Side4 = -100
        SumXZ = (Side1 + Side2 + Side3 + Side4)

        ' A block runs only when its sum is strictly greater than both others, so at most one
        ' plane is tested. On a tie for the largest sum, no block runs and the corners keep their
        ' order.
        If (SumZY > SumXZ) And (SumZY > SumXY) Then
            SepVar11 = ValZWrite1
            SepVar12 = ValYWrite1
            SepVar21 = ValZWrite2
            SepVar22 = ValYWrite2
            SepVar31 = ValZWrite3
            SepVar32 = ValYWrite3
            SepVar41 = ValZWrite4
            SepVar42 = ValYWrite4
            ' If edge 1-4 crosses edge 2-3, corners 1 and 2 are swapped; otherwise, if edge 1-2
            ' crosses edge 4-3, corners 1 and 4 are swapped. Each swap moves all three
            ' coordinates, so every corner stays whole.
            If SegmentsCross(SepVar11, SepVar12, SepVar41, SepVar42, SepVar21, SepVar22, SepVar31, SepVar32) Then
                TempVar = ValXWrite1
                ValXWrite1 = ValXWrite2
                ValXWrite2 = TempVar
                TempVar = ValYWrite1
                ValYWrite1 = ValYWrite2
                ValYWrite2 = TempVar
                TempVar = ValZWrite1
                ValZWrite1 = ValZWrite2
                ValZWrite2 = TempVar
            Else
                If SegmentsCross(SepVar11, SepVar12, SepVar21, SepVar22, SepVar41, SepVar42, SepVar31, SepVar32) Then
                    TempVar = ValXWrite1
                    ValXWrite1 = ValXWrite4
                    ValXWrite4 = TempVar
                    TempVar = ValYWrite1
                    ValYWrite1 = ValYWrite4
                    ValYWrite4 = TempVar
                    TempVar = ValZWrite1
                    ValZWrite1 = ValZWrite4
                    ValZWrite4 = TempVar
                End If
            End If
        End If


        If (SumXZ > SumZY) And (SumXZ > SumXY) Then
            SepVar11 = ValXWrite1
            SepVar12 = ValZWrite1
            SepVar21 = ValXWrite2
            SepVar22 = ValZWrite2
            SepVar31 = ValXWrite3
            SepVar32 = ValZWrite3
            SepVar41 = ValXWrite4
            SepVar42 = ValZWrite4
            If SegmentsCross(SepVar11, SepVar12, SepVar41, SepVar42, SepVar21, SepVar22, SepVar31, SepVar32) Then
                TempVar = ValXWrite1
                ValXWrite1 = ValXWrite2
                ValXWrite2 = TempVar
                TempVar = ValYWrite1
                ValYWrite1 = ValYWrite2
                ValYWrite2 = TempVar
                TempVar = ValZWrite1
                ValZWrite1 = ValZWrite2
                ValZWrite2 = TempVar
            Else
                If SegmentsCross(SepVar11, SepVar12, SepVar21, SepVar22, SepVar41, SepVar42, SepVar31, SepVar32) Then
                    TempVar = ValXWrite1
                    ValXWrite1 = ValXWrite4
                    ValXWrite4 = TempVar
                    TempVar = ValYWrite1
                    ValYWrite1 = ValYWrite4
                    ValYWrite4 = TempVar
                    TempVar = ValZWrite1
                    ValZWrite1 = ValZWrite4
                    ValZWrite4 = TempVar
                End If
            End If
        End If
        If (SumXY > SumXZ) And (SumXY > SumZY) Then
            SepVar11 = ValXWrite1
            SepVar12 = ValYWrite1
            SepVar21 = ValXWrite2
            SepVar22 = ValYWrite2
            SepVar31 = ValXWrite3
            SepVar32 = ValYWrite3
            SepVar41 = ValXWrite4
            SepVar42 = ValYWrite4
            ' Worked case in XY with 1=(0,0), 2=(1,1), 3=(1,0), 4=(0,1). Edges 1-4 and 2-3 are
            ' parallel, so the first test is False. Edges 1-2 and 4-3 meet at (0.5,0.5), so
            ' corners 1 and 4 swap, giving (0,1), (1,1), (1,0), (0,0), a plain square.
            If SegmentsCross(SepVar11, SepVar12, SepVar41, SepVar42, SepVar21, SepVar22, SepVar31, SepVar32) Then
                TempVar = ValXWrite1
                ValXWrite1 = ValXWrite2
                ValXWrite2 = TempVar
                TempVar = ValYWrite1
                ValYWrite1 = ValYWrite2
                ValYWrite2 = TempVar
                TempVar = ValZWrite1
                ValZWrite1 = ValZWrite2
                ValZWrite2 = TempVar
            Else
                If SegmentsCross(SepVar11, SepVar12, SepVar21, SepVar22, SepVar41, SepVar42, SepVar31, SepVar32) Then
                    TempVar = ValXWrite1
                    ValXWrite1 = ValXWrite4
                    ValXWrite4 = TempVar
                    TempVar = ValYWrite1
                    ValYWrite1 = ValYWrite4
                    ValYWrite4 = TempVar
                    TempVar = ValZWrite1
                    ValZWrite1 = ValZWrite4
                    ValZWrite4 = TempVar
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Applies the same two crossing tests and swaps as RemoveBowtie1, but in all three planes in
    ''' turn (ZY, then XZ, then XY) without scoring them. Each stage reloads the SepVar pairs from
    ''' the corner values as the previous stage left them, so a swap made in one plane is seen by
    ''' the tests in the next.
    ''' </summary>
    Sub RemoveBowtie2()

        Dim TempVar As Object
        Dim SepVar11 As Object
        Dim SepVar12 As Object
        Dim SepVar21 As Object
        Dim SepVar22 As Object
        Dim SepVar31 As Object
        Dim SepVar32 As Object
        Dim SepVar41 As Object
        Dim SepVar42 As Object

        SepVar11 = ValZWrite1
        SepVar12 = ValYWrite1
        SepVar21 = ValZWrite2
        SepVar22 = ValYWrite2
        SepVar31 = ValZWrite3
        SepVar32 = ValYWrite3
        SepVar41 = ValZWrite4
        SepVar42 = ValYWrite4
        If SegmentsCross(SepVar11, SepVar12, SepVar41, SepVar42, SepVar21, SepVar22, SepVar31, SepVar32) Then

            TempVar = ValXWrite1
            ValXWrite1 = ValXWrite2
            ValXWrite2 = TempVar
            TempVar = ValYWrite1
            ValYWrite1 = ValYWrite2
            ValYWrite2 = TempVar
            TempVar = ValZWrite1
            ValZWrite1 = ValZWrite2
            ValZWrite2 = TempVar

        Else

            If SegmentsCross(SepVar11, SepVar12, SepVar21, SepVar22, SepVar41, SepVar42, SepVar31, SepVar32) Then

                TempVar = ValXWrite1
                ValXWrite1 = ValXWrite4
                ValXWrite4 = TempVar
                TempVar = ValYWrite1
                ValYWrite1 = ValYWrite4
                ValYWrite4 = TempVar
                TempVar = ValZWrite1
                ValZWrite1 = ValZWrite4
                ValZWrite4 = TempVar

            End If

        End If
        SepVar11 = ValXWrite1
        SepVar12 = ValZWrite1
        SepVar21 = ValXWrite2
        SepVar22 = ValZWrite2
        SepVar31 = ValXWrite3
        SepVar32 = ValZWrite3
        SepVar41 = ValXWrite4
        SepVar42 = ValZWrite4
        If SegmentsCross(SepVar11, SepVar12, SepVar41, SepVar42, SepVar21, SepVar22, SepVar31, SepVar32) Then

            TempVar = ValXWrite1
            ValXWrite1 = ValXWrite2
            ValXWrite2 = TempVar
            TempVar = ValYWrite1
            ValYWrite1 = ValYWrite2
            ValYWrite2 = TempVar
            TempVar = ValZWrite1
            ValZWrite1 = ValZWrite2
            ValZWrite2 = TempVar

        Else

            If SegmentsCross(SepVar11, SepVar12, SepVar21, SepVar22, SepVar41, SepVar42, SepVar31, SepVar32) Then

                TempVar = ValXWrite1
                ValXWrite1 = ValXWrite4
                ValXWrite4 = TempVar
                TempVar = ValYWrite1
                ValYWrite1 = ValYWrite4
                ValYWrite4 = TempVar
                TempVar = ValZWrite1
                ValZWrite1 = ValZWrite4
                ValZWrite4 = TempVar

            End If

        End If
        SepVar11 = ValXWrite1
        SepVar12 = ValYWrite1
        SepVar21 = ValXWrite2
        SepVar22 = ValYWrite2
        SepVar31 = ValXWrite3
        SepVar32 = ValYWrite3
        SepVar41 = ValXWrite4
        SepVar42 = ValYWrite4
        If SegmentsCross(SepVar11, SepVar12, SepVar41, SepVar42, SepVar21, SepVar22, SepVar31, SepVar32) Then

            TempVar = ValXWrite1
            ValXWrite1 = ValXWrite2
            ValXWrite2 = TempVar
            TempVar = ValYWrite1
            ValYWrite1 = ValYWrite2
            ValYWrite2 = TempVar
            TempVar = ValZWrite1
            ValZWrite1 = ValZWrite2
            ValZWrite2 = TempVar

        Else

            If SegmentsCross(SepVar11, SepVar12, SepVar21, SepVar22, SepVar41, SepVar42, SepVar31, SepVar32) Then

                TempVar = ValXWrite1
                ValXWrite1 = ValXWrite4
                ValXWrite4 = TempVar
                TempVar = ValYWrite1
                ValYWrite1 = ValYWrite4
                ValYWrite4 = TempVar
                TempVar = ValZWrite1
                ValZWrite1 = ValZWrite4
                ValZWrite4 = TempVar

            End If

        End If

    End Sub


    ''' <summary>
    ''' Reads the file at oReadArray(CurrentFile), which ConvertObj has set to the input at depth 0,
    ''' and writes OBJ lines for it. The first token picks the action: 0 followed by STEP counts a
    ''' step, 4 and 3 write a quadrilateral or triangle straight from the line's coordinates, and 1
    ''' opens the named file and passes it to SubPart one level deeper. The loop ends at end of
    ''' file, when stopprocess is set, or when an error jumps to MsgBoxerror.
    ''' </summary>
    Sub ParentPart()
        Dim lintIndex As Object
        StepNumber = 1
        f2.Refresh()
        Do While oReadArray(CurrentFile).Peek > -1
            ' stopprocess is checked before each line is read, so setting it ends reading after
            ' the current line; ConvertObj clears it again when the run ends.
            If stopprocess Then Exit Do
            Dim strLine As String = oReadArray(CurrentFile).ReadLine
            LineNumber = LineNumber + 1
            If Check2.Checked Then
                LayerVar = "L" & Str(LineNumber)
            End If
            If Check3.Checked Then
                LayerVar = "S" & Str(StepNumber)
            End If

            f2.Label6.Text = "Line #" + Str(LineNumber)
            f2.Refresh()
            LineData = Split(strLine, " ")
            Dim LineTemp(LineData.GetUpperBound(0)) As Object
            Dim LineVar As Object = 0
            ' Split on single spaces leaves an empty token for each extra space, so lines of three
            ' or more tokens are compacted. LineVar counts the empty tokens skipped so far, and
            ' each slot takes the next non-empty token. For example, 4, empty, 16, 1, 2 becomes 4,
            ' 16, 1, 2 with the last slot unset. Once the scan runs past the end, lintIndex is
            ' pushed beyond the bound to end the For loop.
            If LineData.GetUpperBound(0) > 1 Then
                For lintIndex = 0 To LineData.GetUpperBound(0)
                    Do While lintIndex + LineVar <= LineData.GetUpperBound(0) AndAlso LineData(lintIndex + LineVar) = ""
                        LineVar = LineVar + 1
                    Loop
                    If lintIndex + LineVar > LineData.GetUpperBound(0) Then
                        lintIndex = lintIndex + LineVar
                    Else
                        LineTemp(lintIndex) = LineData(lintIndex + LineVar)
                    End If
                Next
                LineData = LineTemp
            End If


            ' Pads or cuts the tokens to 26 slots, so the fixed positions read below, up to 14,
            ' exist even on short lines such as a bare 0 line.
            ReDim Preserve LineData(25)
            If LineData(0) = "0" Then
                'STEP CHECK
                If UCase(LineData(1)) = "STEP" Then
                    ' LayerVar was built from StepNumber before this increment, so with Check3 the
                    ' first STEP line writes g S 1.
                    StepNumber = StepNumber + 1
                    f2.Label2.Text = "Step #" + StepNumber.ToString
                    f2.Label2.Refresh()
                    If Check3.Checked And LayerVar <> OldLayerVar Then
                        Writer.WriteLine("g " & LayerVar)
                        OldLayerVar = LayerVar
                    End If
                End If



            End If
            If LineData(0) = "4" Then
                'Regular 4 point faces check
                FaceNumber = FaceNumber + 1
                f2.Label7.Text = "Face #" + Str(FaceNumber)
                f2.Label7.Refresh()
                ' Fields 2 to 13 are the four corners as x y z triples. They go into the shared
                ' ValXWrite to ValZWrite values so that the bowtie routines can reorder them
                ' before they are written.
                ValXWrite1 = Val(LineData(2)) : ValYWrite1 = Val(LineData(3)) : ValZWrite1 = Val(LineData(4))
                ValXWrite2 = Val(LineData(5)) : ValYWrite2 = Val(LineData(6)) : ValZWrite2 = Val(LineData(7))
                ValXWrite3 = Val(LineData(8)) : ValYWrite3 = Val(LineData(9)) : ValZWrite3 = Val(LineData(10))
                ValXWrite4 = Val(LineData(11)) : ValYWrite4 = Val(LineData(12)) : ValZWrite4 = Val(LineData(13))
                ' Check1 and Check6 are kept exclusive by their handlers, so at most one routine
                ' runs. With neither checked, the corners are written in the order read.
                If Check1.Checked Then
                    RemoveBowtie1()
                Else
                    If Check6.Checked Then
                        RemoveBowtie2()
                    End If
                End If
                If Check2.Checked And LayerVar <> OldLayerVar Then
                    OldLayerVar = LayerVar
                    Writer.WriteLine("g " & LayerVar)
                End If
                ' The comparison with a number is late-bound under Option Strict Off. Other colour
                ' fields pass through as text into the material name.
                If LineData(1) = 16 Or LineData(1) = 24 Then
                    LineData(1) = 14
                End If
                ' The material name is Ldraw followed by the colour field, and it must match a
                ' material in the library named by the mtllib line that ConvertObj writes.
                Writer.WriteLine("usemtl Ldraw" & LineData(1))


                ' Each face writes its own vertices, in the order x, -y, -z as SubPart writes
                ' them, and no vertex is shared between faces.
                Writer.Write("v " & ValXWrite1 * ScaleVar)
                Writer.Write(" " & (-ValYWrite1) * ScaleVar)
                Writer.WriteLine(" " & (-ValZWrite1) * ScaleVar)
                Writer.Write("v " & ValXWrite2 * ScaleVar)
                Writer.Write(" " & (-ValYWrite2) * ScaleVar)
                Writer.WriteLine(" " & (-ValZWrite2) * ScaleVar)
                Writer.Write("v " & ValXWrite3 * ScaleVar)
                Writer.Write(" " & (-ValYWrite3) * ScaleVar)
                Writer.WriteLine(" " & (-ValZWrite3) * ScaleVar)
                Writer.Write("v " & ValXWrite4 * ScaleVar)
                Writer.Write(" " & (-ValYWrite4) * ScaleVar)
                Writer.WriteLine(" " & (-ValZWrite4) * ScaleVar)
                ' With Vorder at 1, the first quad writes f 1 2 3 4 and the next face starts at 5.
                Writer.WriteLine("f " & Vorder & " " & (Vorder + 1) & " " & (Vorder + 2) & " " & (Vorder + 3))
                Vorder = Vorder + 4
            End If

            'Triangle Faces
            If LineData(0) = "3" Then
                ' Triangles bypass the bowtie routines and the shared corner values; their
                ' coordinates are read from fields 2 to 10 and written directly.
                FaceNumber = FaceNumber + 1
                f2.Label7.Text = "Face #" + Str(FaceNumber)
                f2.Label7.Refresh()
                If Check2.Checked And LayerVar <> OldLayerVar Then
                    OldLayerVar = LayerVar
                    Writer.WriteLine("g " & LayerVar)
                End If
                If LineData(1) = 16 Or LineData(1) = 24 Then
                    LineData(1) = 14
                End If
                Writer.WriteLine("usemtl Ldraw" & LineData(1))

                Writer.Write("v " & Val(LineData(2)) * ScaleVar)
                Writer.Write(" " & (-(Val(LineData(3)))) * ScaleVar)
                Writer.WriteLine(" " & (-(Val(LineData(4)))) * ScaleVar)
                Writer.Write("v " & Val(LineData(5)) * ScaleVar)
                Writer.Write(" " & (-(Val(LineData(6)))) * ScaleVar)
                Writer.WriteLine(" " & (-(Val(LineData(7)))) * ScaleVar)
                Writer.Write("v " & Val(LineData(8)) * ScaleVar)
                Writer.Write(" " & (-(Val(LineData(9)))) * ScaleVar)
                Writer.WriteLine(" " & (-(Val(LineData(10)))) * ScaleVar)
                Writer.WriteLine("f " & Vorder & " " & (Vorder + 1) & " " & (Vorder + 2) & " ")
                Vorder = Vorder + 3
            End If

            If LineData(0) = "1" Then
                ' Field 14 is the referenced file name and fields 2 to 13 its placement.
                Filepath = Findpart(LineData(14))
                ' Entering a reference pushes one level: CurrentFile, PrevColor, PartScalePrev,
                ' oReadArray and oFileArray all grow to the new depth. After SubPart returns, they
                ' are shrunk back the same way, so slot CurrentFile always describes the file
                ' being read.
                CurrentFile = CurrentFile + 1
                ReDim Preserve PrevColor(CurrentFile)
                ' A part in colour 16 or 24 takes the top level's fixed 14, as the faces above do.
                If LineData(1) = 16 Or LineData(1) = 24 Then
                    PrevColor(CurrentFile) = 14
                Else
                    PrevColor(CurrentFile) = LineData(1)
                End If
                ReDim Preserve PartScalePrev(CurrentFile)
                ' The whole token array is stored, so SubPart can read the placement fields for
                ' every vertex of the referenced file and of anything it references.
                PartScalePrev(CurrentFile) = LineData

                ReDim Preserve oReadArray(CurrentFile)
                ReDim Preserve oFileArray(CurrentFile)
                ' An unresolved name raises error 53 unless Ignoreerror is checked, and a failed
                ' OpenText also jumps to MsgBoxerror. The handler shows the name and ends
                ' ParentPart, which ends the conversion. With Ignoreerror checked, an unresolved
                ' reference is skipped and the level is popped as usual.
                On Error GoTo MsgBoxerror
                If Filepath = "" Then
                    If Not Ignoreerror.Checked Then Err.Raise(53)
                Else
                    oReadArray(CurrentFile) = OpenText(Filepath)
                    On Error GoTo 0
                    f2.Label1.Text = Prefile & " - Processing subpart: " & LineData(14)
                    ' SubPart reads from the reader just opened at oReadArray(CurrentFile) and
                    ' returns when that file ends or reading stops.
                    Call SubPart()
                    oReadArray(CurrentFile).Close()
                End If
                CurrentFile = CurrentFile - 1
                ReDim Preserve PrevColor(CurrentFile)
                ReDim Preserve oReadArray(CurrentFile)
                ReDim Preserve oFileArray(CurrentFile)
                ReDim Preserve PartScalePrev(CurrentFile)
            End If


        Loop
Finish:
        Exit Sub
MsgBoxerror:
        ' LineData still holds the failing type 1 line here, so field 14 names the file that was
        ' not found; Resume Finish clears the error and leaves ParentPart.
        MsgBox("I'm sorry but I looked for " & LineData(14) & " At libary parts directories, then at directories of both Import file and export directories. (" & Err.Description & " ) ")
        Resume Finish

    End Sub

    ''' <summary>
    ''' Reads a referenced file from oReadArray(CurrentFile) and writes its faces, carrying each
    ''' vertex through the placements of all enclosing references from the innermost at CurrentFile
    ''' out to depth 1; depth 0 has no placement. Types 4, 3 and 1 are handled as in ParentPart,
    ''' except that colours 16 and 24 take the enclosing colour from PrevColor, and lines, steps and
    ''' group names are not counted or renamed here. A type 1 line calls SubPart again, so the
    ''' nesting depth equals the recursion depth.
    ''' </summary>
    Sub SubPart()
        Dim lintIndex As Object
        Dim lintIndex2 As Object
        Do While oReadArray(CurrentFile).Peek > -1
            If stopprocess Then Exit Do
            Dim strLine As String = oReadArray(CurrentFile).ReadLine
            ' Tokens are compacted and padded exactly as in ParentPart.
            LineData = Split(strLine, " ")
            Dim SepVar1 As Object
            Dim SepVar2 As Object
            Dim SepVar3 As Object
            Dim SepVar4 As Object
            Dim SepVar5 As Object
            Dim SepVar6 As Object
            Dim LineTemp(LineData.GetUpperBound(0)) As Object
            Dim LineVar As Object = 0
            If LineData.GetUpperBound(0) > 1 Then
                For lintIndex = 0 To LineData.GetUpperBound(0)
                    Do While lintIndex + LineVar <= LineData.GetUpperBound(0) AndAlso LineData(lintIndex + LineVar) = ""
                        LineVar = LineVar + 1
                    Loop
                    If lintIndex + LineVar > LineData.GetUpperBound(0) Then
                        lintIndex = lintIndex + LineVar
                    Else
                        LineTemp(lintIndex) = LineData(lintIndex + LineVar)
                    End If
                Next
                LineData = LineTemp
            End If

            ReDim Preserve LineData(25)

            'Regular 4 point faces check
            If LineData(0) = "4" Then
                FaceNumber = FaceNumber + 1
                f2.Label7.Text = "Face #" + Str(FaceNumber)
                f2.Label7.Refresh()
                ValXWrite1 = Val(LineData(2)) : ValYWrite1 = Val(LineData(3)) : ValZWrite1 = Val(LineData(4))
                ValXWrite2 = Val(LineData(5)) : ValYWrite2 = Val(LineData(6)) : ValZWrite2 = Val(LineData(7))
                ValXWrite3 = Val(LineData(8)) : ValYWrite3 = Val(LineData(9)) : ValZWrite3 = Val(LineData(10))
                ValXWrite4 = Val(LineData(11)) : ValYWrite4 = Val(LineData(12)) : ValZWrite4 = Val(LineData(13))
                If Check1.Checked Then
                    RemoveBowtie1()
                Else
                    If Check6.Checked Then
                        RemoveBowtie2()
                    End If
                End If

                If Check2.Checked And LayerVar <> OldLayerVar Then
                    OldLayerVar = LayerVar
                    Writer.WriteLine("g " & LayerVar)

                End If
                ' 16 and 24 use the colour pushed for this level: the colour of the type 1 line
                ' that referenced this file or, if that line also used 16 or 24, the colour
                ' inherited from the level above. For example, a top-level reference in colour 4
                ' to a file whose faces use 16 writes usemtl Ldraw4.
                If LineData(1) = 16 Or LineData(1) = 24 Then
                    Writer.WriteLine("usemtl Ldraw" & Val(PrevColor(CurrentFile)))
                Else
                    Writer.WriteLine("usemtl Ldraw" & Val(LineData(1)))
                End If

                SepVar1 = ValXWrite1
                SepVar2 = ValYWrite1
                SepVar3 = ValZWrite1
                ' Each pass applies one enclosing placement: x' = x*f5 + y*f6 + z*f7 + f2, y' =
                ' x*f8 + y*f9 + z*f10 + f3, z' = x*f11 + y*f12 + z*f13 + f4, where f are the
                ' fields stored at that depth. Counting down applies the innermost placement
                ' first. For example, (1,0,0) under one placement whose fields 2 to 13 are 10 20
                ' 30 1 0 0 0 1 0 0 0 1 becomes (11,20,30) and is written as v 11 -20 -30 at scale
                ' 1.
                For lintIndex2 = CurrentFile To 1 Step -1

                    Tran = PartScalePrev(lintIndex2)
                    SepVar4 = SepVar1 * Val(Tran(5)) + SepVar2 * Val(Tran(6)) + SepVar3 * Val(Tran(7)) + Val(Tran(2))
                    SepVar5 = SepVar1 * Val(Tran(8)) + SepVar2 * Val(Tran(9)) + SepVar3 * Val(Tran(10)) + Val(Tran(3))
                    SepVar6 = SepVar1 * Val(Tran(11)) + SepVar2 * Val(Tran(12)) + SepVar3 * Val(Tran(13)) + Val(Tran(4))
                    SepVar1 = SepVar4
                    SepVar2 = SepVar5
                    SepVar3 = SepVar6

                Next lintIndex2
                Writer.WriteLine("v " & SepVar1 * ScaleVar & " " & -SepVar2 * ScaleVar & " " & -SepVar3 * ScaleVar)

                SepVar1 = ValXWrite2
                SepVar2 = ValYWrite2
                SepVar3 = ValZWrite2
                For lintIndex2 = CurrentFile To 1 Step -1

                    Tran = PartScalePrev(lintIndex2)
                    SepVar4 = SepVar1 * Val(Tran(5)) + SepVar2 * Val(Tran(6)) + SepVar3 * Val(Tran(7)) + Val(Tran(2))
                    SepVar5 = SepVar1 * Val(Tran(8)) + SepVar2 * Val(Tran(9)) + SepVar3 * Val(Tran(10)) + Val(Tran(3))
                    SepVar6 = SepVar1 * Val(Tran(11)) + SepVar2 * Val(Tran(12)) + SepVar3 * Val(Tran(13)) + Val(Tran(4))
                    SepVar1 = SepVar4
                    SepVar2 = SepVar5
                    SepVar3 = SepVar6

                Next lintIndex2
                Writer.WriteLine("v " & SepVar1 * ScaleVar & " " & -SepVar2 * ScaleVar & " " & -SepVar3 * ScaleVar)

                SepVar1 = ValXWrite3
                SepVar2 = ValYWrite3
                SepVar3 = ValZWrite3
                For lintIndex2 = CurrentFile To 1 Step -1

                    Tran = PartScalePrev(lintIndex2)
                    SepVar4 = SepVar1 * Val(Tran(5)) + SepVar2 * Val(Tran(6)) + SepVar3 * Val(Tran(7)) + Val(Tran(2))
                    SepVar5 = SepVar1 * Val(Tran(8)) + SepVar2 * Val(Tran(9)) + SepVar3 * Val(Tran(10)) + Val(Tran(3))
                    SepVar6 = SepVar1 * Val(Tran(11)) + SepVar2 * Val(Tran(12)) + SepVar3 * Val(Tran(13)) + Val(Tran(4))
                    SepVar1 = SepVar4
                    SepVar2 = SepVar5
                    SepVar3 = SepVar6

                Next lintIndex2
                Writer.WriteLine("v " & SepVar1 * ScaleVar & " " & -SepVar2 * ScaleVar & " " & -SepVar3 * ScaleVar)

                SepVar1 = ValXWrite4
                SepVar2 = ValYWrite4
                SepVar3 = ValZWrite4
                For lintIndex2 = CurrentFile To 1 Step -1

                    Tran = PartScalePrev(lintIndex2)
                    SepVar4 = SepVar1 * Val(Tran(5)) + SepVar2 * Val(Tran(6)) + SepVar3 * Val(Tran(7)) + Val(Tran(2))
                    SepVar5 = SepVar1 * Val(Tran(8)) + SepVar2 * Val(Tran(9)) + SepVar3 * Val(Tran(10)) + Val(Tran(3))
                    SepVar6 = SepVar1 * Val(Tran(11)) + SepVar2 * Val(Tran(12)) + SepVar3 * Val(Tran(13)) + Val(Tran(4))
                    SepVar1 = SepVar4
                    SepVar2 = SepVar5
                    SepVar3 = SepVar6

                Next lintIndex2
                Writer.WriteLine("v " & SepVar1 * ScaleVar & " " & -SepVar2 * ScaleVar & " " & -SepVar3 * ScaleVar)

                Writer.WriteLine("f " & Vorder & " " & (Vorder + 1) & " " & (Vorder + 2) & " " & (Vorder + 3))
                Vorder = Vorder + 4

            End If

            'Triangle Faces
            If LineData(0) = "3" Then
                FaceNumber = FaceNumber + 1
                f2.Label7.Text = "Face #" + Str(FaceNumber)
                f2.Label7.Refresh()
                ' The bowtie routines work on the shared ValXWrite to ValZWrite corners, which
                ' this branch neither loads nor reads; the triangle is written from fields 2 to
                ' 10.
                If Check1.Checked Then
                    RemoveBowtie1()
                Else
                    If Check6.Checked Then
                        RemoveBowtie2()
                    End If
                End If
                If Check2.Checked And LayerVar <> OldLayerVar Then
                    OldLayerVar = LayerVar
                    Writer.WriteLine("g " & LayerVar)

                End If
                If LineData(1) = 16 Or LineData(1) = 24 Then
                    Writer.WriteLine("usemtl Ldraw" & Val(PrevColor(CurrentFile)))
                Else
                    Writer.WriteLine("usemtl Ldraw" & Val(LineData(1)))
                End If

                SepVar1 = Val(LineData(2))
                SepVar2 = (Val(LineData(3)))
                SepVar3 = Val(LineData(4))
                For lintIndex2 = CurrentFile To 1 Step -1

                    Tran = PartScalePrev(lintIndex2)
                    SepVar4 = SepVar1 * Val(Tran(5)) + SepVar2 * Val(Tran(6)) + SepVar3 * Val(Tran(7)) + Val(Tran(2))
                    SepVar5 = SepVar1 * Val(Tran(8)) + SepVar2 * Val(Tran(9)) + SepVar3 * Val(Tran(10)) + Val(Tran(3))
                    SepVar6 = SepVar1 * Val(Tran(11)) + SepVar2 * Val(Tran(12)) + SepVar3 * Val(Tran(13)) + Val(Tran(4))
                    SepVar1 = SepVar4
                    SepVar2 = SepVar5
                    SepVar3 = SepVar6

                Next lintIndex2
                Writer.WriteLine("v " & SepVar1 * ScaleVar & " " & -SepVar2 * ScaleVar & " " & -SepVar3 * ScaleVar)

                SepVar1 = Val(LineData(5))
                SepVar2 = (Val(LineData(6)))
                SepVar3 = Val(LineData(7))
                For lintIndex2 = CurrentFile To 1 Step -1

                    Tran = PartScalePrev(lintIndex2)
                    SepVar4 = SepVar1 * Val(Tran(5)) + SepVar2 * Val(Tran(6)) + SepVar3 * Val(Tran(7)) + Val(Tran(2))
                    SepVar5 = SepVar1 * Val(Tran(8)) + SepVar2 * Val(Tran(9)) + SepVar3 * Val(Tran(10)) + Val(Tran(3))
                    SepVar6 = SepVar1 * Val(Tran(11)) + SepVar2 * Val(Tran(12)) + SepVar3 * Val(Tran(13)) + Val(Tran(4))
                    SepVar1 = SepVar4
                    SepVar2 = SepVar5
                    SepVar3 = SepVar6

                Next lintIndex2
                Writer.WriteLine("v " & SepVar1 * ScaleVar & " " & -SepVar2 * ScaleVar & " " & -SepVar3 * ScaleVar)

                SepVar1 = Val(LineData(8))
                SepVar2 = (Val(LineData(9)))
                SepVar3 = Val(LineData(10))
                For lintIndex2 = CurrentFile To 1 Step -1

                    Tran = PartScalePrev(lintIndex2)
                    SepVar4 = SepVar1 * Val(Tran(5)) + SepVar2 * Val(Tran(6)) + SepVar3 * Val(Tran(7)) + Val(Tran(2))
                    SepVar5 = SepVar1 * Val(Tran(8)) + SepVar2 * Val(Tran(9)) + SepVar3 * Val(Tran(10)) + Val(Tran(3))
                    SepVar6 = SepVar1 * Val(Tran(11)) + SepVar2 * Val(Tran(12)) + SepVar3 * Val(Tran(13)) + Val(Tran(4))
                    SepVar1 = SepVar4
                    SepVar2 = SepVar5
                    SepVar3 = SepVar6

                Next lintIndex2
                Writer.WriteLine("v " & SepVar1 * ScaleVar & " " & -SepVar2 * ScaleVar & " " & -SepVar3 * ScaleVar)
                Writer.WriteLine("f " & Vorder & " " & (Vorder + 1) & " " & (Vorder + 2) & " ")
                Vorder = Vorder + 3
            End If


            If LineData(0) = "1" Then
                Filepath = Findpart(LineData(14))
                ' With studs checked, a reference whose name contains stud or stu is skipped
                ' before any level is pushed. GoTo skip jumps to the end of the loop body, so
                ' nothing is written for that reference.
                If studs.Checked Then
                    If InStr(1, LineData(14), "stud") Or InStr(1, LineData(14), "stu") Then
                        GoTo skip
                    End If
                End If
                ' Errors from here on (error 53 for an unresolved name unless Ignoreerror is
                ' checked, or a failed OpenText) go to MsgBoxerror. The handler ends only this
                ' SubPart call, and the caller keeps reading its own file.
                On Error GoTo MsgBoxerror
                CurrentFile = CurrentFile + 1
                ReDim Preserve PrevColor(CurrentFile)
                ' A reference in 16 or 24 copies the enclosing level's colour, so a chain of such
                ' references keeps the nearest explicit colour above it.
                If LineData(1) <> 24 And LineData(1) <> 16 Then
                    PrevColor(CurrentFile) = LineData(1)
                Else
                    PrevColor(CurrentFile) = PrevColor(CurrentFile - 1)
                End If
                ReDim Preserve PartScalePrev(CurrentFile)
                PartScalePrev(CurrentFile) = LineData

                ReDim Preserve oReadArray(CurrentFile + 1)
                ReDim Preserve oFileArray(CurrentFile + 1)
                If Filepath = "" Then
                    If Not Ignoreerror.Checked Then
                        Err.Raise(53)
                    End If
                Else
                    oReadArray(CurrentFile) = OpenText(Filepath)
                    On Error GoTo 0
                    f2.Label1.Text = Prefile & " - Processing subpart: " & LineData(14)
                    Call SubPart()
                    oReadArray(CurrentFile).Close()

                End If
                CurrentFile = CurrentFile - 1
                ReDim Preserve PrevColor(CurrentFile)
                ReDim Preserve oReadArray(CurrentFile)
                ReDim Preserve oFileArray(CurrentFile)
                ReDim Preserve PartScalePrev(CurrentFile)
            End If
skip:
        Loop
Finish:
        Exit Sub
MsgBoxerror:
        MsgBox("I'm sorry but I looked for " & LineData(14) & " At libary parts directories, then at directories of both Import file and export directories. (" & Err.Description & " ) ")
        ' The level that failed to open is given up, so the caller closes this file's reader.
        CurrentFile = CurrentFile - 1
        Resume Finish
    End Sub


    ''' <summary>
    ''' SegmentsCross treats (Var1,Var2)-(Var3,Var4) and (Var5,Var6)-(Var7,Var8) as two 2D segments.
    ''' It returns True when their lines meet at a point inside both segments' ranges. All bounds
    ''' are inclusive, so touching an end point counts, and parallel lines return False.
    ''' </summary>
    Function SegmentsCross(ByVal Var1, ByVal Var2, ByVal Var3, ByVal Var4, ByVal Var5, ByVal Var6, ByVal Var7, ByVal Var8)
        Dim SepVar1 As Object
        Dim SepVar2 As Object
        Dim SepVar3 As Object
        Dim SepVar4 As Object
        Dim SepVar5 As Object
        Dim SepVar6 As Object
        Dim SepVar7 As Object
        Dim SepVar8 As Object

        ' Each segment's line is written as a*x + b*y + c = 0, with x the first coordinate and y
        ' the second. Segment 1 uses a = SepVar1, b = SepVar3, c = SepVar5, and segment 2 uses a =
        ' SepVar2, b = SepVar4, c = SepVar6. Putting either end point into its own equation gives
        ' zero.
        SepVar1 = Var2 - Var4
        SepVar3 = Var3 - Var1
        SepVar5 = Var1 * Var4 - Var3 * Var2
        SepVar2 = Var6 - Var8
        SepVar4 = Var7 - Var5
        SepVar6 = Var5 * Var8 - Var7 * Var6
        ' The value tested is the determinant of the two equations. Coincident segments give zero
        ' as well, so they return False even when they overlap.
        If (SepVar4 * SepVar1 - SepVar3 * SepVar2) = 0 Then
            SegmentsCross = False
            Exit Function
        End If
        ' SepVar7 is the meeting point's second coordinate, found by Cramer's rule. For
        ' (0,0)-(2,2) against (0,2)-(2,0): a1 = -2, b1 = 2, c1 = 0, a2 = 2, b2 = 2, c2 = -4, the
        ' determinant is -8, and SepVar7 = (0*2 - (-4)*(-2)) / -8 = 1.
        SepVar7 = (SepVar5 * SepVar2 - SepVar6 * SepVar1) / (SepVar4 * SepVar1 - SepVar3 * SepVar2)
        ' The first coordinate is then recovered on segment 1 from SepVar7, which needs segment
        ' 1's second coordinates to differ. When they are equal, the function returns False
        ' whatever segment 2 is.
        If Var4 - Var2 = 0 Then
            SegmentsCross = False
            Exit Function
        End If
        ' Continuing the example, SepVar8 = (1 - 0) * 2 / 2 + 0 = 1, and (1,1) lies within both
        ' segments' ranges, so the result is True.
        SepVar8 = (SepVar7 - Var2) * (Var3 - Var1) / (Var4 - Var2) + Var1
        Dim MinSecond1 As Object
        Dim MaxSecond1 As Object
        Dim MinFirst1 As Object
        Dim MaxFirst1 As Object

        Dim MinFirst2 As Object
        Dim MaxFirst2 As Object

        ' Each segment's range on each axis is ordered low to high, so the bounds test works
        ' whichever end comes first.
        MinSecond1 = Var2
        MaxSecond1 = Var4
        If Var4 < Var2 Then
            MinSecond1 = Var4
            MaxSecond1 = Var2
        End If

        MinFirst1 = Var1
        MaxFirst1 = Var3
        If Var3 < Var1 Then
            MinFirst1 = Var3
            MaxFirst1 = Var1
        End If

        Dim MinSecond2 As Object
        Dim MaxSecond2 As Object

        MinSecond2 = Var6
        MaxSecond2 = Var8
        If Var8 < Var6 Then
            MinSecond2 = Var8
            MaxSecond2 = Var6
        End If

        MinFirst2 = Var5
        MaxFirst2 = Var7
        If Var7 < Var5 Then
            MinFirst2 = Var7
            MaxFirst2 = Var5
        End If


        If (SepVar8 >= MinFirst1) And (SepVar8 >= MinFirst2) And (SepVar7 >= MinSecond1) And (SepVar7 >= MinSecond2) And (SepVar8 <= MaxFirst1) And (SepVar8 <= MaxFirst2) And (SepVar7 <= MaxSecond1) And (SepVar7 <= MaxSecond2) Then
            SegmentsCross = True
        Else
            SegmentsCross = False
        End If
    End Function

    ''' <summary>
    ''' ParentPart and SubPart check Check6 only when Check1 is clear, and this pair of handlers
    ''' also keeps the two from being checked together. Clearing one box leaves the other as it is.
    ''' </summary>
    Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged
        If Check1.Checked Then Check6.Checked = False
    End Sub

    ''' <summary>
    ''' Check2 and Check3 choose group names by line or by step and are kept exclusive the same way.
    ''' </summary>
    Private Sub Check2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.CheckedChanged
        If Check2.Checked And Check3.Checked Then
            Check3.Checked = False
        End If
    End Sub

    Private Sub Check3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check3.CheckedChanged
        If Check3.Checked And Check2.Checked Then
            Check2.Checked = False
        End If
    End Sub


    Private Sub Check6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check6.CheckedChanged
        If Check6.Checked Then Check1.Checked = False
    End Sub

    ''' <summary>
    ''' Hides this form and shows f2, runs ConvertObj on a new thread, and pumps messages with
    ''' DoEvents until that thread has stopped, so the forms keep responding while this handler
    ''' waits. The forms are then swapped back.
    ''' </summary>
    Private Sub command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles command1.Click
        Me.Hide()
        f2.Show()
        myThread = New Threading.Thread(AddressOf ConvertObj)
        myThread.Start()
        Do While myThread.ThreadState <> System.Threading.ThreadState.Stopped
            Application.DoEvents()
        Loop
        Me.Show()
        f2.Hide()
    End Sub

    ''' <summary>
    ''' Runs one conversion: sets ScaleVar from the option buttons, opens the input into slot 0 of
    ''' oReadArray and the output into Writer, writes the header, runs ParentPart and closes both.
    ''' Processing stays set for the whole run, and Timer1 reads it. Every exit passes through
    ''' ErrorReturn.
    ''' </summary>
    Sub ConvertObj()
        Processing = True
        CurrentFile = 0

        ' ScaleVar multiplies every written coordinate. Later tests override earlier ones, and
        ' with no option checked ScaleVar keeps whatever value it already had.
        If option1.Checked Then
            ScaleVar = 1
        End If
        If option2.Checked Then
            ScaleVar = 0.4
        End If
        If option3.Checked Then
            ScaleVar = 1 / 63.5
        End If

        ' MsgBoxerror1 covers only opening the input, when nothing has been opened yet.
        On Error GoTo MsgBoxerror1
        oReadArray(0) = OpenText(Text1.Text)
        On Error GoTo MsgBoxerror2
        ' If the output already exists, the user is asked. Any answer other than Yes closes the
        ' input and ends the run without writing.
        If File.Exists(Text2.Text) Then
            Dim Response As Integer
            Response = MsgBox(Text2.Text & " adready exists. Do you want to overwrite it?", 308, "LdrDat2Obj")
            If Response = vbYes Then
                Writer = CreateText(Text2.Text)
            Else
                oReadArray(0).Close()
                GoTo ErrorReturn
            End If
        Else
            Writer = CreateText(Text2.Text)

        End If
        On Error GoTo 0
        LineNumber = 0
        FaceNumber = 0
        Vorder = 1
        Writer.WriteLine("# Converted by LdrDat2Obj")
        ' mtllib names the material library that the usemtl lines refer to; this code only names
        ' that file and does not create it.
        Writer.WriteLine("mtllib Legocolors.mtl")
        f2.Text = "Converting File " & Text1.Text
        ' Prefile is the output path, shown in f2's Label1 together with each subpart name as that
        ' subpart starts.
        Prefile = Text2.Text
        Call ParentPart()
        Writer.Close()
        oReadArray(0).Close()
        GoTo ErrorReturn
MsgBoxerror1:
        MsgBox(Text1.Text & " " & Err.Description)
        Resume ErrorReturn
MsgBoxerror2:
        ' The input was opened before the output failed, so it is closed here.
        oReadArray(0).Close()
        MsgBox(Text2.Text & " " & Err.Description)
        Resume ErrorReturn

' Reached on every path, including both error handlers through Resume. Clearing Processing lets
' Timer1 re-enable the start buttons, and clearing stopprocess keeps a stop request from carrying
' into the next run.
ErrorReturn:
        Processing = False
        stopprocess = False
    End Sub


    ''' <summary>
    ''' Stores the paths, check boxes and scale options under Dat2Obj and Defaults with SaveSetting,
    ''' using the keys Form1_Load reads back. End then stops the whole application at once.
    ''' </summary>
    Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click
        SaveSetting("Dat2Obj", "Defaults", "LastFile", Text1.Text)
        SaveSetting("Dat2Obj", "Defaults", "LastFileConverted", Text2.Text)
        SaveSetting("Dat2Obj", "Defaults", "LibFiles", text3.Text)
        SaveSetting("Dat2Obj", "Defaults", "Set1", CStr(Check1.CheckState))
        SaveSetting("Dat2Obj", "Defaults", "Set2", CStr(Check2.CheckState))
        SaveSetting("Dat2Obj", "Defaults", "Set3", CStr(Check3.CheckState))
        SaveSetting("Dat2Obj", "Defaults", "Set5", CStr(Check5.CheckState))
        SaveSetting("Dat2Obj", "Defaults", "Set6", CStr(Check6.CheckState))
        SaveSetting("Dat2Obj", "Defaults", "Set7", CStr(studs.CheckState))
        SaveSetting("Dat2Obj", "Defaults", "Set8", CStr(Ignoreerror.CheckState))

        ' Options are stored as True or False text, which CBool converts back in Form1_Load.
        SaveSetting("Dat2Obj", "Defaults", "Scale1", CStr(option1.Checked))
        SaveSetting("Dat2Obj", "Defaults", "Scale2", CStr(option2.Checked))
        SaveSetting("Dat2Obj", "Defaults", "Scale3", CStr(option3.Checked))

        End
    End Sub


    ''' <summary>
    ''' Picks the input, then offers an output name made from Text1 with its extension replaced, so
    ''' C:\m\car.ldr gives C:\m\car.Obj. The suggestion uses Text1 even when the input dialog was
    ''' cancelled, and a cancelled output dialog leaves Text2 unchanged.
    ''' </summary>
    Private Sub Command3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command3.Click
        Opener.Title = "Input File"
        Opener.Filter = "Ldraw|*.dat;*.ldr"
        If Opener.ShowDialog() = DialogResult.OK And Opener.FileName <> "" Then
            Text1.Text = Opener.FileName
        End If
        Saver.FileName = KillFileExt(Text1.Text) & ".Obj"
        Saver.Title = "Output File"
        Saver.Filter = "Wavefront|*.Obj"
        If Saver.ShowDialog() = DialogResult.OK And Saver.FileName <> "" Then
            Text2.Text = Saver.FileName
        End If

    End Sub

    Private Sub Command5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command5.Click
        Opener.FileName = "LDRAW.EXE"
        Opener.Title = "LDraw Directory"
        Opener.Filter = "Ldraw Program|LDRAW.EXE"
        If Opener.ShowDialog() = DialogResult.OK And Opener.FileName <> "" Then
            ' text3 keeps the trailing separator, which Findpart relies on when it appends p\,
            ' parts\ and models\.
            text3.Text = KillFilename(Opener.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Returns the path up to and including the last backslash or slash, e.g. C:\lib\LDRAW.EXE
    ''' gives C:\lib\ and /lib/LDRAW.EXE gives /lib/. A string with neither gives an empty string.
    ''' </summary>
    Function KillFilename(ByVal DirandFile)
        Dim directoryLen As Integer
        Dim lintIndex
        directoryLen = 0



        ' Scans from the end, and the directoryLen = 0 guard keeps only the first hit, which is
        ' the rightmost separator.
        For lintIndex = Len(DirandFile) To 1 Step -1
            If (directoryLen = 0) And (Mid(DirandFile, lintIndex, 1) = "\" Or Mid(DirandFile, lintIndex, 1) = "/") Then
                directoryLen = lintIndex
            End If
        Next

        KillFilename = Mid(DirandFile, 1, directoryLen)
    End Function

    ''' <summary>
    ''' Returns DirandFile without the text from its last dot onward, so car.ldr gives car. With no
    ''' dot, directoryLen becomes Len + 1 and Mid takes the whole string.
    ''' </summary>
    Function KillFileExt(ByVal DirandFile)
        Dim directoryLen As Integer
        Dim lintIndex
        directoryLen = 0
        For lintIndex = Len(DirandFile) To 1 Step -1
            If (directoryLen = 0) And (Mid(DirandFile, lintIndex, 1) = ".") Then
                directoryLen = lintIndex
            End If
        Next
        If directoryLen = 0 Then directoryLen = Len(DirandFile) + 1

        KillFileExt = Mid(DirandFile, 1, directoryLen - 1)
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash or slash, e.g. C:\lib\parts\3001.dat or
    ''' /lib/parts/3001.dat gives 3001.dat.
    ''' </summary>
    Function Killdir(ByVal DirandFile)
        Dim directoryLen As Integer
        Dim lintIndex
        directoryLen = 0
        ' directoryLen ends one past the rightmost separator, and Mid takes the rest. With no
        ' separator, directoryLen stays 0, and Mid raises an error for a start of 0.
        For lintIndex = Len(DirandFile) To 1 Step -1
            If (directoryLen = 0) And (Mid(DirandFile, lintIndex, 1) = "\" Or Mid(DirandFile, lintIndex, 1) = "/") Then
                directoryLen = lintIndex + 1
            End If
        Next

        Killdir = Mid(DirandFile, directoryLen, Len(DirandFile) - (directoryLen - 1))
    End Function

    Private Sub Command6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command6.Click
        ' Opens f3 with its two folder lists set to the folders of the input and output files; a
        ' folder that does not exist leaves its list as it was.
        On Error Resume Next
        f3.Dir1.Path = KillFilename(Text1.Text)
        f3.Dir2.Path = KillFilename(Text2.Text)
        Me.Hide()
        f3.Show()
    End Sub

    ''' <summary>
    ''' Resolves a referenced name to the first existing file among the p, parts and models folders
    ''' under text3, then the input file's folder, then the output file's folder. It returns an
    ''' empty string when none exists, which the callers treat as not found. The name is appended as
    ''' it stands, so a name with its own subfolder prefix is looked up under each of these folders,
    ''' and a file present in both p and parts resolves to p.
    ''' </summary>
    Function Findpart(ByVal whatfile)
        If File.Exists(text3.Text & "p\" & whatfile) Then
            Findpart = text3.Text & "p\" & whatfile
            Exit Function
        End If

        If File.Exists(text3.Text & "parts\" & whatfile) Then
            Findpart = text3.Text & "parts\" & whatfile
            Exit Function
        End If

        If File.Exists(text3.Text & "models\" & whatfile) Then
            Findpart = text3.Text & "models\" & whatfile
            Exit Function
        End If


        If File.Exists(KillFilename(Text1.Text) & whatfile) Then
            Findpart = KillFilename(Text1.Text) & whatfile
            Exit Function
        End If
        If File.Exists(KillFilename(Text2.Text) & whatfile) Then
            Findpart = KillFilename(Text2.Text) & whatfile
            Exit Function
        End If
        Findpart = ""

    End Function

    ''' <summary>
    ''' Missing settings default to unchecked boxes and the LDraw unit selected. CInt and CBool
    ''' raise an error on a stored value they cannot convert.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Itemp As String
        StepNumber = 1
        f2.Label2.Text = "Step#" + Str(StepNumber)
        f2.Label2.Refresh()


        Itemp = GetSetting("Dat2Obj", "Defaults", "LastFile", "")
        Text1.Text = Itemp
        Itemp = GetSetting("Dat2Obj", "Defaults", "LastFileConverted", "")
        Text2.Text = Itemp
        Itemp = GetSetting("Dat2Obj", "Defaults", "LibFiles", "")
        text3.Text = Itemp
        Itemp = GetSetting("Dat2Obj", "Defaults", "Set1", CStr(0))
        Check1.CheckState = CInt(Itemp)
        Itemp = GetSetting("Dat2Obj", "Defaults", "Set2", CStr(0))
        Check2.CheckState = CInt(Itemp)
        Itemp = GetSetting("Dat2Obj", "Defaults", "Set3", CStr(0))
        Check3.CheckState = CInt(Itemp)
        Itemp = GetSetting("Dat2Obj", "Defaults", "Set5", CStr(0))
        Check5.CheckState = CInt(Itemp)
        Itemp = GetSetting("Dat2Obj", "Defaults", "Set6", CStr(0))
        Check6.CheckState = CInt(Itemp)
        Itemp = GetSetting("Dat2Obj", "Defaults", "Set7", CStr(0))
        studs.CheckState = CInt(Itemp)
        Itemp = GetSetting("Dat2Obj", "Defaults", "Set8", CStr(0))
        Ignoreerror.CheckState = CInt(Itemp)

        Itemp = GetSetting("Dat2Obj", "Defaults", "Scale1", CStr(True))
        option1.Checked = CBool(Itemp)
        Itemp = GetSetting("Dat2Obj", "Defaults", "Scale2", CStr(False))
        option2.Checked = CBool(Itemp)
        Itemp = GetSetting("Dat2Obj", "Defaults", "Scale3", CStr(False))
        option3.Checked = CBool(Itemp)

        ' LayerVar starts as 0, so the group comparisons have a value before any line sets it.
        LayerVar = "0"
    End Sub

    Private Sub option2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles option2.CheckedChanged

    End Sub

    Private Sub Check4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Polls Processing and enables or disables f1.command1 and f3.Command3 to match. ConvertObj
    ''' only sets the flag, so the buttons can lag a run's start or end by up to one tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Processing Then
            f1.command1.Enabled = False
            f3.Command3.Enabled = False
        Else
            f1.command1.Enabled = True
            f3.Command3.Enabled = True
        End If
    End Sub



    ''' <summary>
    ''' Maps each of the numbers 0 to 15 to a fixed result through a chain of comparisons. Any other
    ''' input matches no branch, so the function returns Nothing.
    ''' </summary>
    Function change24(ByVal Previouscolor)
        If Previouscolor = 0 Then
            change24 = 8
        ElseIf Previouscolor = 1 Then
            change24 = 9
        ElseIf Previouscolor = 2 Then
            change24 = 10
        ElseIf Previouscolor = 3 Then
            change24 = 11
        ElseIf Previouscolor = 4 Then
            change24 = 12
        ElseIf Previouscolor = 5 Then
            change24 = 13
        ElseIf Previouscolor = 6 Then
            change24 = 0
        ElseIf Previouscolor = 7 Then
            change24 = 8
        ElseIf Previouscolor = 8 Then
            change24 = 0
        ElseIf Previouscolor = 9 Then
            change24 = 1
        ElseIf Previouscolor = 10 Then
            change24 = 2
        ElseIf Previouscolor = 11 Then
            change24 = 3
        ElseIf Previouscolor = 12 Then
            change24 = 4
        ElseIf Previouscolor = 13 Then
            change24 = 5
        ElseIf Previouscolor = 14 Then
            change24 = 8
        ElseIf Previouscolor = 15 Then
            change24 = 8
        End If
    End Function

End Class
