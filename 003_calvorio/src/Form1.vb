' Holds the shared state of the main window. The constructor builds the controls, Dispose releases
' the designer's component container, and the fields keep corner coordinates, a bitmap and
' grouping and condition tables for the form's methods.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports System.Security.Cryptography
Imports System.Security.AccessControl
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Bitmap
Imports System.Diagnostics
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, not when called from the
        ' finalizer.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base class is disposed in every case, so the form's own resources are still
        ' released.
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' VB bounds are inclusive, so each of these arrays has five slots, indices 0 to 4.
    ''' </summary>
    Public corner_x(4) As Double
    Public corner_y(4) As Double
    Dim bmp As Bitmap
    ''' <summary>
    ''' Holds 257 entries, indices 0 to 256.
    ''' </summary>
    Dim col_balance(256) As Double
    Dim uux(4) As Double
    Dim vvx(4) As Double
    Dim uuy(4) As Double
    Dim vvy(4) As Double
    Dim aa(4) As Double
    Dim bb(4) As Double
    ''' <summary>
    ''' Holds 76 rows of three columns, in the order the inline labels give.
    ''' </summary>
    Public border_x(75, 2) As Integer 'In_out,Bnum,col_start
    Public bekkai_ari(Max_groupe_count) As Boolean
    Public groupe(Max_groupe_count, 3) As Short '1列目：所属するグループ番号、2列目：科目の種類で決まる0～5の数値、3列目：科目の種類で決まる0～5の数値
    Dim seikai_blank_filenam As String = ""
    Dim sheet_filter As String =
       "JPEG(*.jpg)|*.jpg|ビットマップ(*.bmp)|*.bmp|PNG(*.png)|*.png|tif(*.tif*)|*.tif*|pdf(*.pdf)|*.pdf|zip(*.zip)|*.zip"
    Dim sheet_file_names As String = "*.bmp;*.jpg;*.jpeg;*.png;*.tif*;*.pdf;*.zip"
    Dim tyudan_flg As Boolean = False
    Public jouken_kosu As Integer = 0
    Public jouken_tuki_mondai_groupe(20) As Integer
    ''' <summary>
    ''' Holds 21 rows of three columns.
    ''' </summary>
    Public jouken_mondai_groupe(20, 2) As Integer '1列目:月-1、2列目：その月の上限問題数、3列目：実施した問題数
    Dim pass__ As String = ""
    Dim dialog4_show_count As Integer = 0
    Dim II0OIoO0Oo1l1I0OIo As String = "0"
    Dim kaiki_x(100) As Integer
    Dim kaiki_y(100) As Integer
    Dim sekisann_maisu As Integer = 0
    Dim get_pos_cnt As Integer = 0
End Class
