Option Strict Off
Option Explicit On 
Imports System
Imports System.IO.FileStream
Imports System.Data.OleDb
Imports System.ServiceProcess
Imports System.ComponentModel
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic
Imports System.Web.Mail
Imports System.Configuration.ConfigurationSettings
Imports System.Windows.Forms

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    Private Sub InitializeComponent()

        Dim annotation1 As SolvoTro.IxsaVex.Charting.Annotation = New SolvoTro.IxsaVex.Charting.Annotation
        Dim annotation3 As SolvoTro.IxsaVex.Charting.Annotation

        Dim axisx As SolvoTro.IxsaVex.Charting.AxisX = New SolvoTro.IxsaVex.Charting.AxisX()
        Dim axisx3 As SolvoTro.IxsaVex.Charting.AxisX

        Dim axisx_ As SolvoTro.IxsaVex.Charting.AxisXPrime = New SolvoTro.IxsaVex.Charting.AxisXPrime
        Dim axisx_3 As SolvoTro.IxsaVex.Charting.AxisXPrime

        Dim axisy As SolvoTro.IxsaVex.Charting.AxisY = New SolvoTro.IxsaVex.Charting.AxisY
        Dim axisy3 As SolvoTro.IxsaVex.Charting.AxisY

        Dim axisy_ As SolvoTro.IxsaVex.Charting.AxisYPrime = New SolvoTro.IxsaVex.Charting.AxisYPrime
        Dim axisy_3 As SolvoTro.IxsaVex.Charting.AxisYPrime

        Dim seriesdrawing1 As SolvoTro.IxsaVex.Charting.SeriesDrawing = New SolvoTro.IxsaVex.Charting.SeriesDrawing
        Dim seriesdrawing12 As SolvoTro.IxsaVex.Charting.SeriesDrawing
        Dim seriesdrawing6 As SolvoTro.IxsaVex.Charting.SeriesDrawing
        Dim seriesdrawing8 As SolvoTro.IxsaVex.Charting.SeriesDrawing
        Dim seriesdrawing9 As SolvoTro.IxsaVex.Charting.SeriesDrawing
        Dim seriesdrawing4 As SolvoTro.IxsaVex.Charting.SeriesDrawing = New SolvoTro.IxsaVex.Charting.SeriesDrawing
        Dim seriesdrawing5 As SolvoTro.IxsaVex.Charting.SeriesDrawing = New SolvoTro.IxsaVex.Charting.SeriesDrawing

        annotation3 = New SolvoTro.IxsaVex.Charting.Annotation

        axisx3 = New SolvoTro.IxsaVex.Charting.AxisX()
        axisx_3 = New SolvoTro.IxsaVex.Charting.AxisXPrime
        axisy3 = New SolvoTro.IxsaVex.Charting.AxisY
        axisy_3 = New SolvoTro.IxsaVex.Charting.AxisYPrime

        Dim seriesdrawing10 As SolvoTro.IxsaVex.Charting.SeriesDrawing = New SolvoTro.IxsaVex.Charting.SeriesDrawing
        Dim seriesdrawing11 As SolvoTro.IxsaVex.Charting.SeriesDrawing = New SolvoTro.IxsaVex.Charting.SeriesDrawing
        seriesdrawing12 = New SolvoTro.IxsaVex.Charting.SeriesDrawing
        seriesdrawing6 = New SolvoTro.IxsaVex.Charting.SeriesDrawing
        seriesdrawing8 = New SolvoTro.IxsaVex.Charting.SeriesDrawing
        seriesdrawing9 = New SolvoTro.IxsaVex.Charting.SeriesDrawing

        VbChartWin1 = New SolvoTro.IxsaVex.Charting.VBChartWin
        VbChartWin3 = New SolvoTro.IxsaVex.Charting.VBChartWin
        CType(Me.VbChartWin1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VbChartWin3, System.ComponentModel.ISupportInitialize).BeginInit()
        ' 
        ' VbChartWin1
        ' 
        Me.VbChartWin1.AlternateContextMenu = Nothing
        annotation1.AutoSizeText = False
        annotation1.Background.Transparency = 100
        annotation1.CoupleToObject = SolvoTro.IxsaVex.Charting.CoupleToObject.Location
        annotation1.Location = New System.Drawing.Point(9, 231)
        annotation1.Name = "GridBottomTitle"
        annotation1.Size = New System.Drawing.Size(301, 20)
        annotation1.Text = "All Activity: 12/12/06 - 12/12/06"
        annotation1.TextFormat.DrawShadow = True
        annotation1.TextFormat.Font = New System.Drawing.Font("Arial", 9.75!)
        annotation1.TextFormat.HorizontalAlignment = System.Drawing.StringAlignment.Center
        annotation1.TextFormat.VerticalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin1.Chart.AnnotationList.Add(annotation1)
        Me.VbChartWin1.Chart.Background.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.VbChartWin1.Chart.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(185, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VbChartWin1.Chart.ChartTitle.Anchor = SolvoTro.IxsaVex.Charting.GSAnchorStyles.Right Or (SolvoTro.IxsaVex.Charting.GSAnchorStyles.Top Or SolvoTro.IxsaVex.Charting.GSAnchorStyles.Left)
        Me.VbChartWin1.Chart.ChartTitle.AutoSizeText = False
        Me.VbChartWin1.Chart.ChartTitle.Background.Transparency = 100
        Me.VbChartWin1.Chart.ChartTitle.Location = New System.Drawing.Point(79, 7)
        Me.VbChartWin1.Chart.ChartTitle.Size = New System.Drawing.Size(180, 29)
        Me.VbChartWin1.Chart.ChartTitle.Text = "Enterprise Activity"
        Me.VbChartWin1.Chart.ChartTitle.TextFormat.DrawShadow = True
        Me.VbChartWin1.Chart.ChartTitle.TextFormat.Font = New System.Drawing.Font("Arial", 14.25!)
        Me.VbChartWin1.Chart.ChartTitle.TextFormat.HorizontalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin1.Chart.ChartTitle.TextFormat.VerticalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin1.Chart.ChartType = SolvoTro.IxsaVex.Charting.ChartType.Bar3D
        Me.VbChartWin1.Chart.Grid.Anchor = SolvoTro.IxsaVex.Charting.GSAnchorStyles.All
        Me.VbChartWin1.Chart.Grid.Axis3DX.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        Me.VbChartWin1.Chart.Grid.Axis3DX.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Axis3DX.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Axis3DX.GridLinesOn = True
        CType(Me.VbChartWin1.Chart.Grid.Axis3DX, SolvoTro.IxsaVex.Charting.AxisLinear).MajorTickInterval = 1
        Me.VbChartWin1.Chart.Grid.Axis3DY.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        Me.VbChartWin1.Chart.Grid.Axis3DY.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Axis3DY.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Axis3DY.GridLinesOn = True
        Me.VbChartWin1.Chart.Grid.Axis3DY.LabelFormatMask = "#0."
        CType(Me.VbChartWin1.Chart.Grid.Axis3DY, SolvoTro.IxsaVex.Charting.AxisLinear).MajorTickCount = 5
        Me.VbChartWin1.Chart.Grid.Axis3DZ.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        Me.VbChartWin1.Chart.Grid.Axis3DZ.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Axis3DZ.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Axis3DZ.GridLinesOn = True
        Me.VbChartWin1.Chart.Grid.AxisAngular.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        Me.VbChartWin1.Chart.Grid.AxisAngular.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.AxisAngular.GridLineEndRadius = -1
        Me.VbChartWin1.Chart.Grid.AxisAngular.GridLineStartRadius = -1
        Me.VbChartWin1.Chart.Grid.AxisAngular.LineWidth = 2
        Me.VbChartWin1.Chart.Grid.AxisBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.AxisBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.AxisBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.AxisBackgroundEnabled = True
        Me.VbChartWin1.Chart.Grid.AxisFunnel.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.AxisPie.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        Me.VbChartWin1.Chart.Grid.AxisPie.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.AxisRadar.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        Me.VbChartWin1.Chart.Grid.AxisRadar.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.AxisRadar.LineWidth = 2
        Me.VbChartWin1.Chart.Grid.AxisRadial.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        Me.VbChartWin1.Chart.Grid.AxisRadial.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.AxisRadial.LineWidth = 2
        axisx.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        axisx.AxisPosition = SolvoTro.IxsaVex.Charting.AxisPositionType.NearAxis
        axisx.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisx.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisx.GridLinesOn = True
        axisx.LineWidth = 2
        CType(axisx, SolvoTro.IxsaVex.Charting.AxisLinear).MajorTickInterval = 1
        Me.VbChartWin1.Chart.Grid.AxisX = axisx
        axisx_.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        axisx_.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisx_.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        CType(axisx_, SolvoTro.IxsaVex.Charting.AxisLinear).IsGapAligned = True
        axisx_.LineWidth = 2
        Me.VbChartWin1.Chart.Grid.AxisXPrime = axisx_
        axisy.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        axisy.AxisPosition = SolvoTro.IxsaVex.Charting.AxisPositionType.NearAxis
        axisy.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisy.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisy.GridLinesOn = True
        axisy.LabelFormatMask = "#0."
        axisy.LineWidth = 2
        CType(axisy, SolvoTro.IxsaVex.Charting.AxisLinear).MajorTickCount = 5
        Me.VbChartWin1.Chart.Grid.AxisY = axisy
        axisy_.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        axisy_.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisy_.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisy_.LineWidth = 2
        Me.VbChartWin1.Chart.Grid.AxisYPrime = axisy_
        Me.VbChartWin1.Chart.Grid.Background.Transparency = 100
        Me.VbChartWin1.Chart.Grid.Cage.Outline.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallBack.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallBack.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallBack.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallBack.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallBack.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallBack.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallBack.IsVisible = True
        Me.VbChartWin1.Chart.Grid.Cage.WallBottom.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallBottom.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallBottom.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallBottom.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallBottom.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallBottom.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallBottom.IsVisible = True
        Me.VbChartWin1.Chart.Grid.Cage.WallFront.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallFront.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallFront.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallFront.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallFront.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallFront.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallFront.IsVisible = False
        Me.VbChartWin1.Chart.Grid.Cage.WallLeft.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallLeft.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallLeft.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallLeft.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallLeft.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallLeft.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallLeft.IsVisible = True
        Me.VbChartWin1.Chart.Grid.Cage.WallRight.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallRight.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallRight.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallRight.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallRight.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallRight.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallRight.IsVisible = False
        Me.VbChartWin1.Chart.Grid.Cage.WallThickness = 8
        Me.VbChartWin1.Chart.Grid.Cage.WallTop.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallTop.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallTop.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallTop.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Grid.Cage.WallTop.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Grid.Cage.WallTop.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Grid.Cage.WallTop.IsVisible = False
        Me.VbChartWin1.Chart.Grid.Location = New System.Drawing.Point(-41, -1)
        Me.VbChartWin1.Chart.Grid.Size = New System.Drawing.Size(390, 260)
        Me.VbChartWin1.Chart.Grid.SurfaceChart.SideWallsFill.Color = System.Drawing.Color.PaleGoldenrod
        Me.VbChartWin1.Chart.Legend.Anchor = SolvoTro.IxsaVex.Charting.GSAnchorStyles.Bottom Or (SolvoTro.IxsaVex.Charting.GSAnchorStyles.Top Or SolvoTro.IxsaVex.Charting.GSAnchorStyles.Left)
        Me.VbChartWin1.Chart.Legend.AutoTextColor = False
        Me.VbChartWin1.Chart.Legend.Background.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin1.Chart.Legend.Background.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin1.Chart.Legend.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Legend.Border.BorderType = SolvoTro.IxsaVex.Charting.BorderType.Solid
        Me.VbChartWin1.Chart.Legend.Border.SimpleColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin1.Chart.Legend.Border.SimpleWidth = 2
        Me.VbChartWin1.Chart.Legend.BoxMode = SolvoTro.IxsaVex.Charting.LegendBoxMode.AutoFill
        Me.VbChartWin1.Chart.Legend.BoxSize = New System.Drawing.Size(10, 10)
        Me.VbChartWin1.Chart.Legend.Location = New System.Drawing.Point(264, 57)
        Me.VbChartWin1.Chart.Legend.Size = New System.Drawing.Size(120, 140)
        Me.VbChartWin1.Chart.Legend.TextFormat.Font = New System.Drawing.Font("Arial", 6.75!)
        Me.VbChartWin1.Chart.Legend.TextFormat.HorizontalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin1.Chart.Legend.TextFormat.VerticalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(71, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(0, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(93, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(157, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(230, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer)))
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerLabelsOn = True
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerLineThickness = CType(2, Single)
        Me.VbChartWin1.Chart.SeriesDefaults.MarkerOutlineEnabled = False
        Me.VbChartWin1.Chart.SeriesDefaults.PaletteType = SolvoTro.IxsaVex.Charting.PaletteType.BuiltIn
        seriesdrawing1.MarkerFill.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.MarkerFill.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.MarkerFill.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.MarkerFill.GradientStyle = SolvoTro.IxsaVex.Charting.GradientType.FromCenter
        seriesdrawing1.MarkerFill.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.MarkerFill.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.MarkerLabelsOn = True
        seriesdrawing1.MarkerLine.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.MarkerLine.Thickness = CType(2, Single)
        seriesdrawing1.MarkerType = SolvoTro.IxsaVex.Charting.MarkerType.Cube3D
        seriesdrawing1.PieLabelLineLength = 20
        seriesdrawing1.PieLabelLocation = SolvoTro.IxsaVex.Charting.PieLabelLocation.External
        seriesdrawing1.SeriesName = "Series 1"
        seriesdrawing1.Symbol.Background.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.Symbol.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.Symbol.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.Symbol.Background.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.Symbol.Background.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.Symbol.PatternColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing1.Symbol.Shape = SolvoTro.IxsaVex.Charting.SymbolShape.Square
        seriesdrawing4.MarkerFill.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing4.MarkerFill.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(57, Byte), Integer))
        seriesdrawing4.MarkerFill.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(26, Byte), Integer))
        seriesdrawing4.MarkerFill.GradientStyle = SolvoTro.IxsaVex.Charting.GradientType.FromCenter
        seriesdrawing4.MarkerFill.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing4.MarkerFill.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(79, Byte), Integer), CType(CType(19, Byte), Integer))
        seriesdrawing4.MarkerLabelsOn = True
        seriesdrawing4.MarkerLine.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing4.MarkerLine.Thickness = CType(2, Single)
        seriesdrawing4.MarkerType = SolvoTro.IxsaVex.Charting.MarkerType.Sphere3D
        seriesdrawing4.SeriesName = "Series 2"
        seriesdrawing4.Symbol.Background.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing4.Symbol.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(57, Byte), Integer))
        seriesdrawing4.Symbol.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(26, Byte), Integer))
        seriesdrawing4.Symbol.Background.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing4.Symbol.Background.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(79, Byte), Integer), CType(CType(19, Byte), Integer))
        seriesdrawing4.Symbol.PatternColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing4.Symbol.Shape = SolvoTro.IxsaVex.Charting.SymbolShape.Circle
        seriesdrawing5.MarkerFill.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.MarkerFill.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.MarkerFill.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.MarkerFill.GradientStyle = SolvoTro.IxsaVex.Charting.GradientType.FromCenter
        seriesdrawing5.MarkerFill.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.MarkerFill.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.MarkerLabelsOn = True
        seriesdrawing5.MarkerLine.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.MarkerLine.Thickness = CType(2, Single)
        seriesdrawing5.MarkerType = SolvoTro.IxsaVex.Charting.MarkerType.Sphere3D
        seriesdrawing5.SeriesName = "Series 3"
        seriesdrawing5.Symbol.Background.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.Symbol.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.Symbol.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.Symbol.Background.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.Symbol.Background.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.Symbol.PatternColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing5.Symbol.Shape = SolvoTro.IxsaVex.Charting.SymbolShape.Pyramid
        Me.VbChartWin1.Chart.SeriesDrawingList.Add(seriesdrawing1)
        Me.VbChartWin1.Chart.SeriesDrawingList.Add(seriesdrawing4)
        Me.VbChartWin1.Chart.SeriesDrawingList.Add(seriesdrawing5)
        Me.VbChartWin1.Chart.Size = New System.Drawing.Size(390, 260)
        Me.VbChartWin1.Location = New System.Drawing.Point(136, 48)
        Me.VbChartWin1.Name = "VbChartWin1"
        Me.VbChartWin1.Size = New System.Drawing.Size(390, 260)
        Me.VbChartWin1.TabIndex = 0
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsX, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsY, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsZ, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextX, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextY, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextZ, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesNames, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.DataPointsPerSeries, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.All, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsX, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsY, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsZ, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextX, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextY, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextZ, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesNames, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.DataPointsPerSeries, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.All, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsX, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsY, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsZ, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextX, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextY, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextZ, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesNames, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.DataPointsPerSeries, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.All, VbChartWin1.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin1.Chart.ReconcileDataAndRecalcForCodeGen()
        ' 
        ' VbChartWin3
        ' 
        Me.VbChartWin3.AlternateContextMenu = Nothing
        annotation3.AutoSizeText = False
        annotation3.Background.Transparency = 100
        annotation3.CoupleToObject = SolvoTro.IxsaVex.Charting.CoupleToObject.Location
        annotation3.Location = New System.Drawing.Point(57, 231)
        annotation3.Name = "GridBottomTitle"
        annotation3.Size = New System.Drawing.Size(281, 20)
        annotation3.Text = "Object Edits: 12/07/06 - 12/08/06"
        annotation3.TextFormat.DrawShadow = True
        annotation3.TextFormat.Font = New System.Drawing.Font("Arial", 9.75!)
        annotation3.TextFormat.HorizontalAlignment = System.Drawing.StringAlignment.Center
        annotation3.TextFormat.VerticalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin3.Chart.AnnotationList.Add(annotation3)
        Me.VbChartWin3.Chart.Background.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.VbChartWin3.Chart.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(185, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VbChartWin3.Chart.ChartTitle.Anchor = SolvoTro.IxsaVex.Charting.GSAnchorStyles.Right Or (SolvoTro.IxsaVex.Charting.GSAnchorStyles.Top Or SolvoTro.IxsaVex.Charting.GSAnchorStyles.Left)
        Me.VbChartWin3.Chart.ChartTitle.AutoSizeText = False
        Me.VbChartWin3.Chart.ChartTitle.Background.Transparency = 100
        Me.VbChartWin3.Chart.ChartTitle.Location = New System.Drawing.Point(105, 8)
        Me.VbChartWin3.Chart.ChartTitle.Size = New System.Drawing.Size(169, 23)
        Me.VbChartWin3.Chart.ChartTitle.Text = "Domain Activity"
        Me.VbChartWin3.Chart.ChartTitle.TextFormat.DrawShadow = True
        Me.VbChartWin3.Chart.ChartTitle.TextFormat.Font = New System.Drawing.Font("Arial", 14.25!)
        Me.VbChartWin3.Chart.ChartTitle.TextFormat.HorizontalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin3.Chart.ChartTitle.TextFormat.VerticalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin3.Chart.ChartType = SolvoTro.IxsaVex.Charting.ChartType.Line
        Me.VbChartWin3.Chart.Grid.Anchor = SolvoTro.IxsaVex.Charting.GSAnchorStyles.All
        Me.VbChartWin3.Chart.Grid.Axis3DX.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        Me.VbChartWin3.Chart.Grid.Axis3DX.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Axis3DX.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Axis3DX.GridLinesOn = True
        CType(Me.VbChartWin3.Chart.Grid.Axis3DX, SolvoTro.IxsaVex.Charting.AxisLinear).IsGapAligned = True
        Me.VbChartWin3.Chart.Grid.Axis3DX.LabelProperties.DrawShadow = True
        Me.VbChartWin3.Chart.Grid.Axis3DX.LabelProperties.Font = New System.Drawing.Font("Arial", 8.25!)
        CType(Me.VbChartWin3.Chart.Grid.Axis3DX, SolvoTro.IxsaVex.Charting.AxisLinear).MajorTickInterval = 1
        Me.VbChartWin3.Chart.Grid.Axis3DY.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        Me.VbChartWin3.Chart.Grid.Axis3DY.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Axis3DY.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Axis3DY.GridLinesOn = True
        Me.VbChartWin3.Chart.Grid.Axis3DY.LabelFormatMask = "#0."
        Me.VbChartWin3.Chart.Grid.Axis3DY.LabelProperties.DrawShadow = True
        Me.VbChartWin3.Chart.Grid.Axis3DY.LabelProperties.Font = New System.Drawing.Font("Arial", 8.25!)
        CType(Me.VbChartWin3.Chart.Grid.Axis3DY, SolvoTro.IxsaVex.Charting.AxisLinear).MajorTickCount = 5
        Me.VbChartWin3.Chart.Grid.Axis3DZ.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        Me.VbChartWin3.Chart.Grid.Axis3DZ.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Axis3DZ.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Axis3DZ.GridLinesOn = True
        CType(Me.VbChartWin3.Chart.Grid.Axis3DZ, SolvoTro.IxsaVex.Charting.AxisLinear).IsGapAligned = True
        Me.VbChartWin3.Chart.Grid.AxisAngular.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        Me.VbChartWin3.Chart.Grid.AxisAngular.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.AxisAngular.GridLineEndRadius = -1
        Me.VbChartWin3.Chart.Grid.AxisAngular.GridLineStartRadius = -1
        Me.VbChartWin3.Chart.Grid.AxisAngular.LineWidth = 2
        Me.VbChartWin3.Chart.Grid.AxisBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.AxisBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.AxisBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.AxisBackgroundEnabled = True
        Me.VbChartWin3.Chart.Grid.AxisFunnel.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.AxisPie.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        Me.VbChartWin3.Chart.Grid.AxisPie.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.AxisRadar.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        Me.VbChartWin3.Chart.Grid.AxisRadar.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.AxisRadar.LineWidth = 2
        Me.VbChartWin3.Chart.Grid.AxisRadial.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        Me.VbChartWin3.Chart.Grid.AxisRadial.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.AxisRadial.LineWidth = 2
        axisx3.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        axisx3.AxisPosition = SolvoTro.IxsaVex.Charting.AxisPositionType.NearAxis
        axisx3.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisx3.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisx3.GridLinesOn = True
        CType(axisx3, SolvoTro.IxsaVex.Charting.AxisLinear).IsGapAligned = True
        axisx3.LineWidth = 2
        CType(axisx3, SolvoTro.IxsaVex.Charting.AxisLinear).MajorTickInterval = 1
        Me.VbChartWin3.Chart.Grid.AxisX = axisx3
        axisx_3.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.Data
        axisx_3.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisx_3.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        CType(axisx_3, SolvoTro.IxsaVex.Charting.AxisLinear).IsGapAligned = True
        axisx_3.LineWidth = 2
        Me.VbChartWin3.Chart.Grid.AxisXPrime = axisx_3
        axisy3.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        axisy3.AxisPosition = SolvoTro.IxsaVex.Charting.AxisPositionType.NearAxis
        axisy3.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisy3.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisy3.GridLinesOn = True
        axisy3.LabelFormatMask = "#0."
        axisy3.LineWidth = 2
        CType(axisy3, SolvoTro.IxsaVex.Charting.AxisLinear).MajorTickCount = 5
        Me.VbChartWin3.Chart.Grid.AxisY = axisy3
        axisy_3.AxisMode = SolvoTro.IxsaVex.Charting.AxisMode.None
        axisy_3.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisy_3.GridLineProperties.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        axisy_3.LineWidth = 2
        Me.VbChartWin3.Chart.Grid.AxisYPrime = axisy_3
        Me.VbChartWin3.Chart.Grid.Background.Transparency = 100
        Me.VbChartWin3.Chart.Grid.Cage.Outline.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallBack.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallBack.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallBack.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallBack.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallBack.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallBack.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallBack.IsVisible = True
        Me.VbChartWin3.Chart.Grid.Cage.WallBottom.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallBottom.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallBottom.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallBottom.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallBottom.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallBottom.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallBottom.IsVisible = True
        Me.VbChartWin3.Chart.Grid.Cage.WallFront.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallFront.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallFront.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallFront.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallFront.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallFront.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallFront.IsVisible = False
        Me.VbChartWin3.Chart.Grid.Cage.WallLeft.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallLeft.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallLeft.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallLeft.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallLeft.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallLeft.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallLeft.IsVisible = True
        Me.VbChartWin3.Chart.Grid.Cage.WallRight.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallRight.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallRight.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallRight.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallRight.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallRight.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallRight.IsVisible = False
        Me.VbChartWin3.Chart.Grid.Cage.WallThickness = 8
        Me.VbChartWin3.Chart.Grid.Cage.WallTop.ExteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallTop.ExteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallTop.ExteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallTop.InteriorBackground.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Grid.Cage.WallTop.InteriorBackground.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Grid.Cage.WallTop.InteriorBackground.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Grid.Cage.WallTop.IsVisible = False
        Me.VbChartWin3.Chart.Grid.ClipToBottomMargin = False
        Me.VbChartWin3.Chart.Grid.ClipToLeftMargin = False
        Me.VbChartWin3.Chart.Grid.ClipToRightMargin = False
        Me.VbChartWin3.Chart.Grid.ClipToTopMargin = False
        Me.VbChartWin3.Chart.Grid.Location = New System.Drawing.Point(-17, 3)
        Me.VbChartWin3.Chart.Grid.Size = New System.Drawing.Size(430, 242)
        Me.VbChartWin3.Chart.Grid.SurfaceChart.SideWallsFill.Color = System.Drawing.Color.PaleGoldenrod
        Me.VbChartWin3.Chart.Legend.Anchor = SolvoTro.IxsaVex.Charting.GSAnchorStyles.Bottom Or (SolvoTro.IxsaVex.Charting.GSAnchorStyles.Top Or SolvoTro.IxsaVex.Charting.GSAnchorStyles.Left)
        Me.VbChartWin3.Chart.Legend.AutoTextColor = False
        Me.VbChartWin3.Chart.Legend.Background.BackgroundType = SolvoTro.IxsaVex.Charting.BackgroundType.Gradient
        Me.VbChartWin3.Chart.Legend.Background.GradientEndColor = System.Drawing.Color.White
        Me.VbChartWin3.Chart.Legend.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Legend.Border.BorderType = SolvoTro.IxsaVex.Charting.BorderType.Solid
        Me.VbChartWin3.Chart.Legend.Border.SimpleColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.Legend.Border.SimpleWidth = 2
        Me.VbChartWin3.Chart.Legend.IsVisible = False
        Me.VbChartWin3.Chart.Legend.Location = New System.Drawing.Point(312, 47)
        Me.VbChartWin3.Chart.Legend.Size = New System.Drawing.Size(73, 127)
        Me.VbChartWin3.Chart.Legend.TextFormat.HorizontalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin3.Chart.Legend.TextFormat.VerticalAlignment = System.Drawing.StringAlignment.Center
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(71, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(0, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(93, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(157, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(230, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer)))
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerLineThickness = CType(2, Single)
        Me.VbChartWin3.Chart.SeriesDefaults.MarkerOutlineEnabled = False
        Me.VbChartWin3.Chart.SeriesDefaults.PaletteType = SolvoTro.IxsaVex.Charting.PaletteType.BuiltIn
        seriesdrawing10.MarkerFill.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.MarkerFill.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.MarkerFill.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.MarkerFill.GradientStyle = SolvoTro.IxsaVex.Charting.GradientType.FromCenter
        seriesdrawing10.MarkerFill.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.MarkerFill.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.MarkerLine.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.MarkerLine.Thickness = CType(2, Single)
        seriesdrawing10.MarkerType = SolvoTro.IxsaVex.Charting.MarkerType.Rectangle
        seriesdrawing10.SeriesName = "Series 1"
        seriesdrawing10.Symbol.Background.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.Symbol.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.Symbol.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.Symbol.Background.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.Symbol.Background.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.Symbol.PatternColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing10.Symbol.Shape = SolvoTro.IxsaVex.Charting.SymbolShape.Square
        seriesdrawing11.MarkerFill.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing11.MarkerFill.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(57, Byte), Integer))
        seriesdrawing11.MarkerFill.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(26, Byte), Integer))
        seriesdrawing11.MarkerFill.GradientStyle = SolvoTro.IxsaVex.Charting.GradientType.FromCenter
        seriesdrawing11.MarkerFill.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing11.MarkerFill.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(79, Byte), Integer), CType(CType(19, Byte), Integer))
        seriesdrawing11.MarkerLine.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing11.MarkerLine.Thickness = CType(2, Single)
        seriesdrawing11.MarkerType = SolvoTro.IxsaVex.Charting.MarkerType.Rectangle
        seriesdrawing11.SeriesName = "Series 2"
        seriesdrawing11.Symbol.Background.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing11.Symbol.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(57, Byte), Integer))
        seriesdrawing11.Symbol.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(26, Byte), Integer))
        seriesdrawing11.Symbol.Background.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing11.Symbol.Background.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(79, Byte), Integer), CType(CType(19, Byte), Integer))
        seriesdrawing11.Symbol.PatternColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(38, Byte), Integer))
        seriesdrawing11.Symbol.Shape = SolvoTro.IxsaVex.Charting.SymbolShape.Circle
        seriesdrawing12.MarkerFill.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.MarkerFill.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.MarkerFill.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.MarkerFill.GradientStyle = SolvoTro.IxsaVex.Charting.GradientType.FromCenter
        seriesdrawing12.MarkerFill.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.MarkerFill.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.MarkerLine.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.MarkerLine.Thickness = CType(2, Single)
        seriesdrawing12.MarkerType = SolvoTro.IxsaVex.Charting.MarkerType.Rectangle
        seriesdrawing12.SeriesName = "Series 3"
        seriesdrawing12.Symbol.Background.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.Symbol.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.Symbol.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.Symbol.Background.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.Symbol.Background.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.Symbol.PatternColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        seriesdrawing12.Symbol.Shape = SolvoTro.IxsaVex.Charting.SymbolShape.Pyramid
        seriesdrawing6.MarkerFill.Color = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.MarkerFill.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.MarkerFill.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.MarkerFill.GradientStyle = SolvoTro.IxsaVex.Charting.GradientType.FromCenter
        seriesdrawing6.MarkerFill.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.MarkerFill.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer))
        seriesdrawing6.MarkerLine.Color = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.MarkerLine.Thickness = CType(2, Single)
        seriesdrawing6.MarkerType = SolvoTro.IxsaVex.Charting.MarkerType.Rectangle
        seriesdrawing6.SeriesName = "Series Name"
        seriesdrawing6.Symbol.Background.Color = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.Symbol.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.Symbol.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.Symbol.Background.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.Symbol.Background.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer))
        seriesdrawing6.Symbol.PatternColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing6.Symbol.Shape = SolvoTro.IxsaVex.Charting.SymbolShape.XCross
        seriesdrawing8.MarkerFill.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing8.MarkerFill.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing8.MarkerFill.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(26, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing8.MarkerFill.GradientStyle = SolvoTro.IxsaVex.Charting.GradientType.FromCenter
        seriesdrawing8.MarkerFill.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing8.MarkerFill.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(36, Byte), Integer))
        seriesdrawing8.MarkerLine.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing8.MarkerLine.Thickness = CType(2, Single)
        seriesdrawing8.MarkerType = SolvoTro.IxsaVex.Charting.MarkerType.Rectangle
        seriesdrawing8.SeriesName = "Series Name"
        seriesdrawing8.Symbol.Background.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing8.Symbol.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing8.Symbol.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(26, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing8.Symbol.Background.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing8.Symbol.Background.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(36, Byte), Integer))
        seriesdrawing8.Symbol.PatternColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(71, Byte), Integer))
        seriesdrawing9.MarkerFill.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing9.MarkerFill.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing9.MarkerFill.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing9.MarkerFill.GradientStyle = SolvoTro.IxsaVex.Charting.GradientType.FromCenter
        seriesdrawing9.MarkerFill.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing9.MarkerFill.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer))
        seriesdrawing9.MarkerLine.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing9.MarkerLine.Thickness = CType(2, Single)
        seriesdrawing9.MarkerType = SolvoTro.IxsaVex.Charting.MarkerType.Rectangle
        seriesdrawing9.SeriesName = "Series Name"
        seriesdrawing9.Symbol.Background.Color = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing9.Symbol.Background.GradientEndColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing9.Symbol.Background.GradientStartColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing9.Symbol.Background.PatternBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        seriesdrawing9.Symbol.Background.PatternForegroundColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer))
        seriesdrawing9.Symbol.PatternColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.VbChartWin3.Chart.SeriesDrawingList.Add(seriesdrawing10)
        Me.VbChartWin3.Chart.SeriesDrawingList.Add(seriesdrawing11)
        Me.VbChartWin3.Chart.SeriesDrawingList.Add(seriesdrawing12)
        Me.VbChartWin3.Chart.SeriesDrawingList.Add(seriesdrawing6)
        Me.VbChartWin3.Chart.SeriesDrawingList.Add(seriesdrawing8)
        Me.VbChartWin3.Chart.SeriesDrawingList.Add(seriesdrawing9)
        Me.VbChartWin3.Chart.Size = New System.Drawing.Size(390, 260)
        Me.VbChartWin3.Location = New System.Drawing.Point(56, 328)
        Me.VbChartWin3.Name = "VbChartWin3"
        Me.VbChartWin3.Size = New System.Drawing.Size(390, 260)
        Me.VbChartWin3.TabIndex = 2
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesNames, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.DataPointsPerSeries, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.All, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesNames, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.DataPointsPerSeries, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(1).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.All, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesNames, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.DataPointsPerSeries, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(2).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.All, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(3).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(3).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(3).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(3).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(3).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(3).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(3).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesNames, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(3).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.DataPointsPerSeries, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(3).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.All, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(4).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(4).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(4).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(4).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(4).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(4).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(4).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesNames, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(4).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.DataPointsPerSeries, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(4).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.All, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(5).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(5).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(5).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesLabelsZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(5).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextX, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(5).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextY, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(5).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.LabelTextZ, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(5).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.SeriesNames, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(5).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.DataPointsPerSeries, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.SeriesDrawingList.GetSeriesDrawing(5).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.All, VbChartWin3.Chart.OleDBConnect.OleDBDataProvider, "@userData")
        Me.VbChartWin3.Chart.ReconcileDataAndRecalcForCodeGen()
        CType(Me.VbChartWin1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VbChartWin3, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

End Class
