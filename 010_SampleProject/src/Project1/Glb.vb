' Holds the program's shared state as public module fields, so every part of the program reads and
' writes the same values without passing them around. RcvDat records appear in several roles (RD,
' FileRD, RefRD, FileRefRD), as do FFTInDat/FFTOutDat buffer pairs and Grp.GrpDat graph data.
' Array fields in these structures stay Nothing until Initialize is called on that instance, so
' each one must be initialized before it is indexed. Assigning one structure to another copies the
' scalar fields, but both copies then share the same arrays.
Option Strict Off
Option Explicit On

Imports System

Namespace Project1
Module Glb1

    Public FileFV As TypeFrqView                                'M H
    Public GLB_PointsOfDriver As Short                      'H       ＡＭＰ毎の測定ポイント数
    Public GLB_Points As Short
    Public GLB_FftAmpValue As Short
    Public GLB_FftTrqValue As Short
    Public GLB_FftOffValue As Short
    Public GLB_FftSmpValue As Short
    Public GLB_FftModeValue As Short
    Public GLB_FftFceEnabled As Boolean
    Public GLB_FftFceValue As Short
    Public GLB_FFTMaxFreq As Double
    ''' <summary>
    ''' Sets the upper bound for all buffer sizes below; DAry and RcvDat add 10 spare slots, while
    ''' the FFT buffers do not.
    ''' </summary>
    Public Const MAX_FFT_POINTS As Short = 4096              'M H
    Public Const GLB_GXMAG As Short = 1600                  'M H
    Public ComExUse As Short
    Public Void As Object

    Public RD As RcvDat
    Public Structure DAry
        <VBFixedArray(MAX_FFT_POINTS + 10)> Dim D() As Double
        Public Sub Initialize()
            ' VB upper bounds are inclusive, so 4096 + 10 gives indices 0 to 4106, which is 4107
            ' elements.
            ReDim D(MAX_FFT_POINTS + 10)
        End Sub
    End Structure

    Public Structure RcvDat
        Dim KisyuCode As Integer
        Dim R1 As Byte
        Dim R2 As Byte
        Dim BuI As Short
        Dim Smp As Short
        Dim Amp As Integer
        Dim Trq As Integer
        Dim Off As Integer
        Dim Pnt As Integer
        Dim FceEnabled As Boolean
        Dim Fce As Short
        Dim Mode As Short
        Dim TSrv As Double
        Dim TSmp As Double

        <VBFixedArray(MAX_FFT_POINTS + 10)> Dim RBuf() As Short
        <VBFixedArray(MAX_FFT_POINTS + 10)> Dim IBuf() As Double
        <VBFixedArray(MAX_FFT_POINTS + 10)> Dim OBuf() As Double
        Dim DataReady As Boolean                        'H M
        ''' <summary>
        ''' Allocates all three buffers at the same size; calling it again replaces them with fresh
        ''' zeroed arrays and discards their earlier contents.
        ''' </summary>
        Public Sub Initialize()
            ReDim RBuf(MAX_FFT_POINTS + 10)
            ReDim IBuf(MAX_FFT_POINTS + 10)
            ReDim OBuf(MAX_FFT_POINTS + 10)
        End Sub
    End Structure
    Public Structure TypeFrqView
        Dim FrqPos As Short                                 'M H
        Dim FrqMag As Short                                 'M H
        Dim PsePos As Short                                 'H
        Dim PseMag As Short                                 'H
        Dim TimPos As Short                                 'H
        Dim TimMag As Short                                 'H
        Dim Smoothing As Short                              'M H
        Dim CurSw As Short                                  'M H
        Dim CurPos As Short                                 'M H
        Dim CovSw As Short                                  'M H
    End Structure

End Module
Module Glb3

    Public fd_OUT As Glb4.FFTOutDat                'H

End Module


Module Glb5

    Public PGD As Grp.GrpDat                            'FS30X
End Module
Module Glb6

    Public fd_IN As Glb4.FFTInDat
End Module

Module Glb4
Public Structure FFTOutDat
    '----FFTに使用する配列----
    <VBFixedArray(MAX_FFT_POINTS)> Dim OXBuf() As Double         '0～4095
    <VBFixedArray(MAX_FFT_POINTS)> Dim OYBuf() As Double         '0～4095
    Public Sub Initialize()
        ' An upper bound of 4096 gives 4097 elements, indices 0 to 4096.
        ReDim OXBuf(MAX_FFT_POINTS)
        ReDim OYBuf(MAX_FFT_POINTS)
    End Sub
End Structure


Public Structure FFTInDat
    '----FFTに使用する配列----
    <VBFixedArray(MAX_FFT_POINTS)> Dim IXBuf() As Double         '0～4095
    <VBFixedArray(MAX_FFT_POINTS)> Dim IYBuf() As Double         '0～4095
    Public Sub Initialize()
        ReDim IXBuf(MAX_FFT_POINTS)
        ReDim IYBuf(MAX_FFT_POINTS)
    End Sub
End Structure
End Module
''' <summary>
''' Both delegates take no arguments and return nothing, so any parameterless Sub can be bound to
''' them.
''' </summary>
Delegate Sub AxisDispDelegate()
Delegate Sub CommErrorDelegate()

Module Glb8
    ''' <summary>
    ''' Has the same layout as RD but is a separate instance, so it needs its own Initialize call
    ''' before its buffers are used.
    ''' </summary>
    Public FileRD As RcvDat

End Module
Module Glb9
    Public RefRD As RcvDat

End Module
Module Glb10
    Public Reffd_IN As Glb4.FFTInDat
End Module
Module Glb11
    Public Reffd_OUT As Glb4.FFTOutDat
End Module
Module Glb12
    Public RefGGD As Grp.GrpDat
End Module
Module Glb13
    Public RefPGD As Grp.GrpDat
End Module
Module GlbFft
    Public FileRefRD As RcvDat
End Module

End Namespace
