' Builds a named block definition in the active drawing that holds a small symbol made of straight
' lines, with the symbol chosen by which of four options on Form_main is checked. Mak_BLOCK_VBA
' first derives the block name from the option and scans Adoc.Blocks. If a block of that name is
' already defined, it leaves at once, so repeated calls never add a second copy or redraw an
' existing one. Otherwise it adds the block with its base point at the origin and draws that
' option's lines in block units, each with ByBlock properties on layer 0.
Partial Module main_Drw_VBA
    Public Sub Mak_BLOCK_VBA()
        ' Colour 0, lineweight -2 and the "ByBlock" linetype are the ByBlock settings of the CAD
        ' object model, so every line drawn below takes its colour, weight and linetype from
        ' whichever block reference displays it. All the AddLine calls share these four values.
        Dim color_v = 0
        Dim LineWeight_v As Double = -2
        Dim Linetype_v = "ByBlock"
        Dim LinetypeScale_v As Double = 1
        ' The name comes from the first checked option in the order gen1, gen2, gen3, keba2, while
        ' each drawing section below tests its own option separately. If none is checked, BLOKNAME
        ' keeps whatever value it already held.
        If Form_main.Opt_gen1.Checked = True Then

            BLOKNAME = "sibgen_1"

        ElseIf Form_main.Opt_gen2.Checked = True Then

            BLOKNAME = "sibgen_2"

        ElseIf Form_main.Opt_gen3.Checked = True Then

            BLOKNAME = "sibgen_3"

        ElseIf Form_main.Opt_keba2.Checked = True Then

            BLOKNAME = "sibkeba_2"

        End If

        Dim blk As Object = Nothing
        Dim BlokExists As Object
        Dim BlokExistsbool = False
        BlokExists = Adoc.Blocks

        For Each BlokExists_i In BlokExists

            If BlokExists_i.name = BLOKNAME Then

                BlokExistsbool = True
                ' Leaving the whole Sub on the first definition with a matching name means an
                ' existing block is left untouched and nothing after the loop runs.
                Exit Sub

            End If

        Next
        ' Three-element arrays (indices 0 to 2) hold X, Y and Z. ptl1 and ptl2 are refilled before
        ' every AddLine call, and every Z value stays 0.
        Dim pt As Double() = New Double(2) {}
        Dim ptl1 As Double() = New Double(2) {}
        Dim ptl2 As Double() = New Double(2) {}

        pt(0) = 0 : pt(1) = 0 : pt(2) = 0 ' Make the block actor

        ' The block's base point is pt, the origin, so the coordinates below are offsets from the
        ' insertion point of each reference.
        If BlokExistsbool = False Then blk = Adoc.Blocks.Add(pt, BLOKNAME)

        ' Draws three vertical lines centred on Y = 0 at X = 0, 0.2 and 0.4, with lengths 1, 0.6
        ' and 0.2, so they get shorter to the right.
        If Form_main.Opt_gen1.Checked = True Then

            ptl1(0) = 0 : ptl1(1) = -0.5 : ptl1(2) = 0 :
            ptl2(0) = 0 : ptl2(1) = 0.5 : ptl2(2) = 0
            ' Each entity goes on layer "0" with the shared ByBlock values, so changing one of
            ' those values here changes how this line looks in every reference.
            With blk.AddLine(ptl1, ptl2)
                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v

            End With
            ptl1(0) = 0.2 : ptl1(1) = -0.3 : ptl1(2) = 0 :
            ptl2(0) = 0.2 : ptl2(1) = 0.3 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)

                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With
            ptl1(0) = 0.4 : ptl1(1) = -0.1 : ptl1(2) = 0 :
            ptl2(0) = 0.4 : ptl2(1) = 0.1 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)

                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With

        End If
        ' Draws six lines joined end to end: from (0,-0.5) up to (0,0.5), down to (0.2,-0.3), up
        ' to (0.2,0.3), down to (0.4,-0.1), up to (0.4,0.1) and in to (0.5,0). Each segment starts
        ' where the last one ended, so together they read as one zigzag even though each is a
        ' separate line entity.
        If Form_main.Opt_gen2.Checked = True Then

            ptl1(0) = 0 : ptl1(1) = -0.5 : ptl1(2) = 0 :
            ptl2(0) = 0 : ptl2(1) = 0.5 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)
                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With
            ptl1(0) = 0 : ptl1(1) = 0.5 : ptl1(2) = 0 :
            ptl2(0) = 0.2 : ptl2(1) = -0.3 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)

                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With
            ptl1(0) = 0.2 : ptl1(1) = -0.3 : ptl1(2) = 0 :
            ptl2(0) = 0.2 : ptl2(1) = 0.3 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)

                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With
            ptl1(0) = 0.2 : ptl1(1) = 0.3 : ptl1(2) = 0 :
            ptl2(0) = 0.4 : ptl2(1) = -0.1 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)

                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With
            ptl1(0) = 0.4 : ptl1(1) = -0.1 : ptl1(2) = 0 :
            ptl2(0) = 0.4 : ptl2(1) = 0.1 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)

                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With
            ptl1(0) = 0.4 : ptl1(1) = 0.1 : ptl1(2) = 0 :
            ptl2(0) = 0.5 : ptl2(1) = 0 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)

                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With

        End If
        ' Draws two parallel vertical lines of length 1 centred on Y = 0, at X = 0 and X = 0.2.
        If Form_main.Opt_gen3.Checked = True Then

            ptl1(0) = 0 : ptl1(1) = -0.5 : ptl1(2) = 0 :
            ptl2(0) = 0 : ptl2(1) = 0.5 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)
                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With
            ptl1(0) = 0.2 : ptl1(1) = -0.5 : ptl1(2) = 0 :
            ptl2(0) = 0.2 : ptl2(1) = 0.5 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)

                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With

        End If
        ' Draws a short tick from (0,-0.05) to (0,0.05) and a unit line along +X from the origin
        ' to (1,0).
        If Form_main.Opt_keba2.Checked = True Then

            ptl1(0) = 0 : ptl1(1) = -0.05 : ptl1(2) = 0 :
            ptl2(0) = 0 : ptl2(1) = 0.05 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)
                .Layer = "0"

                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With
            ptl1(0) = 0 : ptl1(1) = 0 : ptl1(2) = 0 :
            ptl2(0) = 1 : ptl2(1) = 0 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)
                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v

            End With
            ' These two lines run from the tick's ends to (1,0), closing a narrow triangle 0.1
            ' wide at X = 0 that tapers to a point at the far end of the axis line.
            ptl1(0) = 0 : ptl1(1) = -0.05 : ptl1(2) = 0 :
            ptl2(0) = 1 : ptl2(1) = 0 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)
                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v
            End With
            ptl1(0) = 0 : ptl1(1) = 0.05 : ptl1(2) = 0 :
            ptl2(0) = 1 : ptl2(1) = 0 : ptl2(2) = 0
            With blk.AddLine(ptl1, ptl2)
                .Layer = "0"
                .Color = color_v
                .LineWeight = LineWeight_v
                .Linetype = Linetype_v
                .LinetypeScale = LinetypeScale_v

            End With
        End If

    End Sub

End Module
