' Animate builds frames of an animated text caption and stores them in Sprites, one loop pass at a
' time, for as long as IsReady stays True. Each pass first moves the state of whichever effect
' EffectSelector.Text names: the translation in Contrast and OffsetY, the scale in Weight and
' Bias, the colours, or the strip offsets in Solarize and Posterize. It then draws the
' MessageTextBox caption into a fresh AnimationWidth by AnimationHeight 24bpp bitmap through a
' rotate, scale and translate matrix. Strip, spin and wipe effects then rework that bitmap or add
' their own frames. _scaledValue is shared by nearly every effect as a hold counter, and
' ApplyFrameEffects is called whenever an effect finishes a cycle. Any exception ends the loop and
' is shown in a message box.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Persia
Imports WindowsApplication1

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Runs the whole frame-generation loop inline and returns only when the effect selector is
    ''' gone, when IsReady stops being True, or when an exception is caught. No Return statement
    ''' exists, so the Object result is Nothing. Frames go to Sprites at _frameIndex, which advances
    ''' once for every stored frame.
    ''' </summary>
    Public Function Animate() As Object
        ' These locals are declared once per call, not once per pass, so turns, spin, pivotX and
        ' pastMiddle keep their values across loop passes. They start at 0 or False only when
        ' Animate is entered again.
        Dim pivotX As Short
        Dim pastMiddle As Boolean
        Dim turns As Short
        Dim spin As Short
        Dim rowPasses As Short
        Dim colPasses As Short
        ' IsModified is raised before any frame is produced, so it is already True even if the
        ' loop body never runs.
        IsModified = True
        Try
            ' This method never assigns IsReady. The loop therefore ends only through the Exit
            ' Function below, an exception, or IsReady being changed by another member while the
            ' loop runs.
            While IsReady = True
                ' When the EffectSelector control has not been created, the method exits at once
                ' and no frame is stored for that pass. All the effect selection below depends on
                ' reading its Text.
                If EffectSelector.Created Then
                    ' This effect moves nothing. It finishes once the hold counter _scaledValue
                    ' has counted down to 0, one step per pass. With a hatch or gradient fill it
                    ' finishes only on a pass where IsAnimated is True, which the fill blocks
                    ' further down set when SizeX completes its cycle.
                    If EffectSelector.Text = SettingKeys.Decode("7Ev80EvyBou1") Then
                        If _scaledValue = 0 Then
                            ' The hatch test comes first, so when both fill boxes are checked the
                            ' hatch branch decides. Both fill branches wait for IsAnimated, while
                            ' a plain solid caption finishes as soon as the hold counter is 0.
                            If HatchCheckBox.Checked Then
                                If IsAnimated Then ApplyFrameEffects()
                            ElseIf GradientCheckBox.Checked Then
                                If IsAnimated Then ApplyFrameEffects()
                            Else : ApplyFrameEffects()
                            End If
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' Contrast is the horizontal translation used by the matrix below. Here it
                    ' rises by speed with no clamp until it reaches ImageWidth. For example,
                    ' starting at 0 with ImageWidth 10 and speed 4, it goes 4, 8, 12, and the
                    ' fourth pass finishes and restarts from ImageHeight.
                    If EffectSelector.Text = SettingKeys.Decode("67PDv9DivwS1") Then
                        If Contrast < ImageWidth Then
                            ' Every moving pass copies the new Contrast into Total and sets
                            ' ShowLabels. The vertical effects below do the same with OffsetY,
                            ' Processed and UseShadow.
                            Contrast += speed : ShowLabels = True : Total = Contrast
                        Else : ApplyFrameEffects() : Contrast = ImageHeight
                        End If
                    End If
                    ' This is the mirror of the previous branch: Contrast falls by speed until it
                    ' is no longer above ImageHeight, then the cycle is finished and restarts from
                    ' ImageWidth. Here the reset happens before ApplyFrameEffects, whereas the
                    ' rising branch resets after it.
                    If EffectSelector.Text = SettingKeys.Decode("6gWCv87Hvwm1") Then
                        If Contrast > ImageHeight Then
                            Contrast -= speed : ShowLabels = True : Total = Contrast
                        Else : Contrast = ImageWidth : ApplyFrameEffects()
                        End If
                    End If
                    ' OffsetY is the vertical translation, applied negated, so lowering it moves
                    ' the caption down on the bitmap. It falls by speed until it reaches
                    ' ElapsedTicks, then restarts from ElapsedTotal.
                    If EffectSelector.Text = SettingKeys.Decode("6wODv5bDv87Giw0Hyw==1") Then
                        If OffsetY > ElapsedTicks Then
                            OffsetY -= speed : UseShadow = True : Processed = OffsetY
                        Else : OffsetY = ElapsedTotal : ApplyFrameEffects()
                        End If
                    End If
                    ' This is the upward counterpart: OffsetY rises from ElapsedTicks to
                    ' ElapsedTotal with no clamp, then the cycle finishes and restarts from
                    ' ElapsedTicks.
                    If EffectSelector.Text = SettingKeys.Decode("6wODv5bDvyixhwbCw4==1") Then
                        If OffsetY < ElapsedTotal Then
                            OffsetY += speed : UseShadow = True : Processed = OffsetY
                        Else : OffsetY = ElapsedTicks : ApplyFrameEffects()
                        End If
                    End If
                    ' Unlike the effects above, this one stops exactly on Zoom. A step that would
                    ' pass Zoom is replaced by Zoom itself. With Contrast 0, Zoom 10 and speed 4,
                    ' the values are 4, 8 and then 10, because 8 + 4 is not below 10.
                    If EffectSelector.Text = SettingKeys.Decode("7Ev80Ev5P9vwS1") Then
                        If Contrast < Zoom Then
                            If Contrast + speed < Zoom Then
                                Contrast += speed
                            Else : Contrast = Zoom
                            End If
                            ShowLabels = True : Total = Contrast
                            ' The hold counter is re-armed on every moving pass, so the countdown
                            ' only starts once the caption has arrived. With HeightNumeric at 2,
                            ' the caption then rests for 40 passes before the cycle finishes.
                            _scaledValue = HeightNumeric.Value * 20
                        ElseIf _scaledValue = 0 Then
                            ApplyFrameEffects() : Contrast = ImageHeight
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' This is the decreasing twin of the Zoom approach. Contrast falls toward
                    ' Zoom, is clamped onto it, rests for HeightNumeric.Value * 20 passes, and
                    ' then restarts from ImageWidth.
                    If EffectSelector.Text = SettingKeys.Decode("7Ev80Ev5P9vwm1") Then
                        If Contrast > Zoom Then
                            If Contrast - speed > Zoom Then
                                Contrast -= speed
                            Else : Contrast = Zoom
                            End If
                            ShowLabels = True : Total = Contrast
                            _scaledValue = HeightNumeric.Value * 20
                        ElseIf _scaledValue = 0 Then
                            Contrast = ImageWidth : ApplyFrameEffects()
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' This applies the same clamped approach and hold vertically. OffsetY falls
                    ' toward Tilt, rests, and then restarts from ElapsedTotal.
                    If EffectSelector.Text = SettingKeys.Decode("6wODv5bDv5P9vwixhg==1") Then
                        If OffsetY > Tilt Then
                            If OffsetY - speed > Tilt Then
                                OffsetY -= speed
                            Else : OffsetY = Tilt
                            End If
                            UseShadow = True : Processed = OffsetY
                            _scaledValue = HeightNumeric.Value * 20
                        ElseIf _scaledValue = 0 Then
                            OffsetY = ElapsedTotal : ApplyFrameEffects()
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' OffsetY rises toward Tilt, clamped onto it, rests for the hold count, and
                    ' then restarts from ElapsedTicks.
                    If EffectSelector.Text = SettingKeys.Decode("6wODv5bDv5P9vyixhg==1") Then
                        If OffsetY < Tilt Then
                            If OffsetY + speed < Tilt Then
                                OffsetY += speed
                            Else : OffsetY = Tilt
                            End If
                            UseShadow = True : Processed = OffsetY
                            _scaledValue = HeightNumeric.Value * 20
                        ElseIf _scaledValue = 0 Then
                            OffsetY = ElapsedTicks : ApplyFrameEffects()
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' Here the hold comes before the movement. Contrast does not advance until
                    ' _scaledValue has counted down to 0. On reaching ImageWidth the counter is
                    ' re-armed and Contrast jumps to Zoom, so the next cycle first rests at Zoom
                    ' and then moves again.
                    If EffectSelector.Text = SettingKeys.Decode("7Ev80EvyBowAwC5078tYPRD4FwA1") Then
                        If Contrast < ImageWidth Then
                            If _scaledValue = 0 Then
                                Contrast += speed : ShowLabels = True : Total = Contrast
                            Else : _scaledValue -= 1
                            End If
                        Else : _scaledValue = HeightNumeric.Value * 20 : ApplyFrameEffects() : Contrast = Zoom
                        End If
                    End If
                    ' This is the decreasing form of the wait-then-move pattern: after each
                    ' countdown Contrast falls by speed toward ImageHeight, and on arrival it
                    ' re-arms the hold and jumps back to Zoom.
                    If EffectSelector.Text = SettingKeys.Decode("7Ev80EvyBowGj5017klwA2079WS1") Then
                        If Contrast > ImageHeight Then
                            If _scaledValue = 0 Then
                                Contrast -= speed : ShowLabels = True : Total = Contrast
                            Else : _scaledValue -= 1
                            End If
                        Else : _scaledValue = HeightNumeric.Value * 20 : Contrast = Zoom : ApplyFrameEffects()
                        End If
                    End If
                    ' This is the vertical wait-then-move pattern toward ElapsedTicks. Completion
                    ' re-arms the hold and puts OffsetY back on Tilt before finishing.
                    If EffectSelector.Text = SettingKeys.Decode("6wODv5bDv5MAwC5078tYPRD4FwA2079WixhA==1") Then
                        If OffsetY > ElapsedTicks Then
                            If _scaledValue = 0 Then
                                OffsetY -= speed : UseShadow = True : Processed = OffsetY
                            Else : _scaledValue -= 1
                            End If
                        Else : _scaledValue = HeightNumeric.Value * 20 : OffsetY = Tilt : ApplyFrameEffects()
                        End If
                    End If
                    ' This is the upward wait-then-move pattern toward ElapsedTotal. Like the
                    ' branch above, it restarts from Tilt after each finished cycle.
                    If EffectSelector.Text = SettingKeys.Decode("6wODv5bDv5MAwC5078tYPRD4FwA2079Wixhw==1") Then
                        If OffsetY < ElapsedTotal Then
                            If _scaledValue = 0 Then
                                OffsetY += speed : UseShadow = True : Processed = OffsetY
                            Else : _scaledValue -= 1
                            End If
                        Else : _scaledValue = HeightNumeric.Value * 20 : OffsetY = Tilt : ApplyFrameEffects()
                        End If
                    End If
                    ' The sway is applied on top of whatever effect is running. Layer walks
                    ' between -3 and 3, nudging OffsetY one pixel per pass, and IsBlended holds
                    ' the direction. Each end costs one pass that only flips the flag, so a full
                    ' swing from -3 back to -3 takes 14 passes.
                    If VerticalSwayCheckBox.Checked Then
                        If IsBlended = False Then
                            If Layer < 3 Then
                                Layer += 1 : OffsetY += 1
                            Else : IsBlended = True
                            End If
                        Else
                            If Layer > -3 Then
                                Layer -= 1 : OffsetY -= 1
                            Else : IsBlended = False
                            End If
                        End If
                    End If
                    ' This is the same oscillation on the horizontal axis. Frame walks between -3
                    ' and 3, shifting Contrast by one pixel per pass, and IsTiled holds the
                    ' direction.
                    If HorizontalSwayCheckBox.Checked Then
                        If IsTiled = False Then
                            If Frame < 3 Then
                                Frame += 1 : Contrast += 1
                            Else : IsTiled = True
                            End If
                        Else
                            If Frame > -3 Then
                                Frame -= 1 : Contrast -= 1
                            Else : IsTiled = False
                            End If
                        End If
                    End If
                    ' This is a colour flash. Alpha counts passes down, and at 0 the primary and
                    ' secondary colours trade places between BorderColorDialog and
                    ' ShadowColorDialog. IsMirrored records which way round they are. The red,
                    ' green and blue channels are refreshed from PrimaryColor, and the solid text
                    ' brush is built from them.
                    If EffectSelector.Text = SettingKeys.Decode("7D8SxlAAAA10") Then
                        If Alpha = 0 Then
                            ' The reload value 10 - speed sets the flash rate. With speed 4, Alpha
                            ' runs 6, 5, 4, 3, 2, 1, 0, so the colours swap every 7 passes. A
                            ' larger speed gives faster flashing.
                            Alpha = 10 - speed
                            If IsMirrored = True Then
                                IsMirrored = False : PrimaryColor = BorderColorDialog.Color : SecondaryColor = ShadowColorDialog.Color
                                RedChannel = PrimaryColor.R : GreenChannel = PrimaryColor.G : BlueChannel = PrimaryColor.B
                            Else
                                IsMirrored = True : PrimaryColor = ShadowColorDialog.Color : SecondaryColor = BorderColorDialog.Color
                                RedChannel = PrimaryColor.R : GreenChannel = PrimaryColor.G : BlueChannel = PrimaryColor.B
                            End If
                        Else : Alpha -= 1
                        End If
                        If _scaledValue <= 0 Then
                            ' In a single-line If every colon-separated statement belongs to the
                            ' Then part. So both the reset of _scaledValue to 1 and
                            ' ApplyFrameEffects happen only while the colours are in the swapped
                            ' state. Otherwise the counter just stays at or below 0.
                            If IsMirrored = True Then _scaledValue = 1 : ApplyFrameEffects()
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' This variant flashes only the text colour. PrimaryColor alternates between
                    ' the two dialogs, but SecondaryColor, which clears the background, is left as
                    ' it was.
                    If EffectSelector.Text = SettingKeys.Decode("rgB80FCCAAAAkw1") Then
                        If Alpha = 0 Then
                            Alpha = 10 - speed
                            If IsMirrored = True Then
                                IsMirrored = False : PrimaryColor = BorderColorDialog.Color
                                RedChannel = PrimaryColor.R : GreenChannel = PrimaryColor.G : BlueChannel = PrimaryColor.B
                            Else
                                IsMirrored = True : PrimaryColor = ShadowColorDialog.Color
                                RedChannel = PrimaryColor.R : GreenChannel = PrimaryColor.G : BlueChannel = PrimaryColor.B
                            End If
                        Else : Alpha -= 1
                        End If
                        If _scaledValue <= 0 Then
                            If IsMirrored = True Then _scaledValue = 1 : ApplyFrameEffects()
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' Radius is mirrored into OpacityNumeric.Value, and that value is the rotation
                    ' angle used by the matrix below, so this branch spins the caption by speed
                    ' degrees per pass. Each full turn subtracts HeightNumeric.Value * 10 from the
                    ' hold counter. With HeightNumeric at 3 and a counter of 60, two turns bring
                    ' it to 0 and the third turn finishes.
                    If EffectSelector.Text = SettingKeys.Decode("oAwLCgyBhgAAAA==1") Then
                        If Radius >= 360 Then
                            Radius = 0
                            If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= HeightNumeric.Value * 10
                        Else : Radius += speed : OpacityNumeric.Value = Radius
                        End If
                    End If
                    ' Weight is the horizontal scale in tenths, because the matrix divides it by
                    ' 10. Angle grows by speed/10 toward StretchNumeric.Value/10, and Weight
                    ' follows Angle * 10, with 100 used outside the open range 0.1 to 100.
                    ' IsLooping switches the branch from growing to holding and then shrinking.
                    If EffectSelector.Text = SettingKeys.Decode("pw+DxA==2078VYg1") Then
                        If IsLooping = False Then
                            If Angle < StretchNumeric.Value / 10 Then
                                ' The final step is trimmed so that Angle lands exactly on the
                                ' target. With StretchNumeric at 30, speed 5 and Angle starting at
                                ' 0, Angle goes 0.5, 1.0 and so on up to 3.0, so Weight runs 5 to
                                ' 30. The next pass sees Angle is no longer below 3.0, sets
                                ' IsLooping and arms the hold.
                                If StretchNumeric.Value / 10 - Angle > speed / 10 Then Angle += speed / 10 Else Angle += StretchNumeric.Value / 10 - Angle
                                If Angle * 10 < 100 And Angle * 10 > 0.1 Then Invert = True : Weight = Angle * 10 Else Invert = True : Weight = 100
                            Else : IsLooping = True : _scaledValue = HeightNumeric.Value * 20
                            End If
                        ElseIf _scaledValue = 0 Then
                            ' After the hold, Angle shrinks by speed/10. Weight tracks Angle * 10
                            ' but falls back to 1 outside the open range 1 to 100, and Angle is
                            ' floored at 0.1. Once Angle is 0.2 or less the cycle finishes and
                            ' growth starts again.
                            If Angle > 0.2 Then
                                Angle -= speed / 10
                                If Angle * 10 > 1 And Angle * 10 < 100 Then Invert = True : Weight = Angle * 10 Else Invert = True : Weight = 1
                                If Angle < 0.1 Then Angle = 0.1
                            Else : ApplyFrameEffects() : IsLooping = False
                            End If
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' This is the same grow, hold and shrink cycle on the vertical scale. Bias
                    ' follows Angle * 10 toward WidthNumeric.Value, and the IsLooping flag is
                    ' shared with the horizontal version.
                    If EffectSelector.Text = SettingKeys.Decode("oiDD4OTyxA==1") Then
                        If IsLooping = False Then
                            If Angle < WidthNumeric.Value / 10 Then
                                If WidthNumeric.Value / 10 - Angle > speed / 10 Then Angle += speed / 10 Else Angle += WidthNumeric.Value / 10 - Angle
                                If Angle * 10 < 100 And Angle * 10 > 0.1 Then Bias = Angle * 10 Else UseOutline = True : Bias = 100
                            Else : IsLooping = True : _scaledValue = HeightNumeric.Value * 20
                            End If
                        ElseIf _scaledValue = 0 Then
                            If Angle > 0.2 Then
                                Angle -= speed / 10
                                If Angle * 10 > 1 And Angle * 10 < 100 Then UseOutline = True : Bias = Angle * 10 Else UseOutline = True : Bias = 1
                                If Angle < 0.1 Then Angle = 0.1
                            Else : ApplyFrameEffects() : IsLooping = False
                            End If
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' Both axes grow together. Angle heads for the larger of WidthNumeric and
                    ' StretchNumeric, divided by 10, while Bias and Weight each follow Angle * 10
                    ' only while it is still below their own control value. The axis with the
                    ' smaller setting therefore stops growing first.
                    If EffectSelector.Text = SettingKeys.Decode("6wODv5bDvxcOOIOAeHz3vzmMWw==1") Then
                        If WidthNumeric.Value > StretchNumeric.Value Then
                            If Angle < WidthNumeric.Value / 10 Then
                                If WidthNumeric.Value / 10 - Angle > speed / 10 Then Angle += speed / 10 Else Angle = WidthNumeric.Value / 10
                                If Angle * 10 < 100 And Angle * 10 > 0.1 Then
                                    ' Each axis is capped by its own control value. With
                                    ' WidthNumeric at 40 and StretchNumeric at 20, Weight stops
                                    ' changing once Angle * 10 reaches 20, while Bias keeps
                                    ' growing to 40.
                                    If Angle * 10 < WidthNumeric.Value Then Bias = Angle * 10
                                    If Angle * 10 < StretchNumeric.Value Then Weight = Angle * 10
                                Else : Weight = 100 : Bias = 100
                                End If
                            ElseIf _scaledValue = 0 Then
                                ' On arrival the hold is counted down, with Bias and Weight pinned
                                ' to their full control values. When the counter reaches 0 the
                                ' cycle finishes, Angle drops back to 0.1 and a fresh hold is
                                ' armed, so growth restarts from almost nothing.
                                ApplyFrameEffects()
                                If Angle * 10 < WidthNumeric.Value Then Bias = Angle * 10
                                If Angle * 10 < StretchNumeric.Value Then Weight = Angle * 10
                                Angle = 0.1 : _scaledValue = HeightNumeric.Value * 20
                            Else : Bias = WidthNumeric.Value : Weight = StretchNumeric.Value : _scaledValue -= 1
                            End If
                        Else
                            If Angle < StretchNumeric.Value / 10 Then
                                If StretchNumeric.Value / 10 - Angle > speed / 10 Then Angle += speed / 10 Else Angle = StretchNumeric.Value / 10
                                If Angle * 10 < 100 And Angle * 10 > 0.1 Then
                                    If Angle * 10 < WidthNumeric.Value Then Bias = Angle * 10
                                    If Angle * 10 < StretchNumeric.Value Then Weight = Angle * 10
                                Else : Weight = 100 : Bias = 100
                                End If
                            ElseIf _scaledValue = 0 Then
                                ApplyFrameEffects()
                                If Angle * 10 < WidthNumeric.Value Then Bias = Angle * 10
                                If Angle * 10 < StretchNumeric.Value Then Weight = Angle * 10
                                Angle = 0.1 : _scaledValue = HeightNumeric.Value * 20
                            Else : Bias = WidthNumeric.Value : Weight = StretchNumeric.Value : _scaledValue -= 1
                            End If
                        End If
                    End If
                    ' This is the shrinking counterpart of the grow effect above. After each hold,
                    ' Angle falls by speed/10, and Bias and Weight follow it, each capped by its
                    ' own control value, or fall to 1 once Angle * 10 is no longer above 1.
                    If EffectSelector.Text = SettingKeys.Decode("oTC0wCUKzRA==1") Then
                        If _scaledValue = 0 Then
                            If Angle > 0.2 Then
                                Angle -= speed / 10
                                If Angle * 10 > 1 And Angle * 10 < 100 Then
                                    If Angle * 10 < WidthNumeric.Value Then Bias = Angle * 10
                                    If Angle * 10 < StretchNumeric.Value Then Weight = Angle * 10
                                Else : Weight = 1 : Bias = 1
                                End If
                                If Angle < 0.1 Then Angle = 0.1
                            Else : ApplyFrameEffects() : Weight = StretchNumeric.Value : Bias = WidthNumeric.Value
                                ' Finishing restores full size so the next cycle shrinks from the
                                ' start again. Weight and Bias go back to their control values,
                                ' Angle goes to the larger control value divided by 10, and the
                                ' hold is re-armed.
                                If WidthNumeric.Value > StretchNumeric.Value Then Angle = WidthNumeric.Value / 10 Else Angle = StretchNumeric.Value / 10
                                _scaledValue = HeightNumeric.Value * 20
                            End If
                        Else : _scaledValue -= 1
                        End If
                    End If
                    ' This combines the two-axis grow and the shrink into one cycle, with ShowGrid
                    ' as the phase flag. While it is False the caption grows. Once the target is
                    ' reached it is set True with a hold armed, and after the hold the caption
                    ' shrinks until the cycle finishes and ShowGrid is cleared.
                    If EffectSelector.Text = SettingKeys.Decode("6wODv5bDvxcOOIOAeHz3vzmMWw==2041vzmMOEgRQzDjA1") Then
                        If WidthNumeric.Value > StretchNumeric.Value Then
                            If ShowGrid = False Then
                                If Angle < WidthNumeric.Value / 10 Then
                                    If WidthNumeric.Value / 10 - Angle > speed / 10 Then Angle += speed / 10 Else Angle += WidthNumeric.Value / 10 - Angle
                                    If Angle * 10 < 100 And Angle * 10 > 0.1 Then
                                        If Angle * 10 < WidthNumeric.Value Then Bias = Angle * 10
                                        If Angle * 10 < StretchNumeric.Value Then Weight = Angle * 10
                                    Else : Weight = 100 : Bias = 100
                                    End If
                                Else : ShowGrid = True : _scaledValue = HeightNumeric.Value * 20
                                End If
                            ElseIf _scaledValue = 0 Then
                                If Angle > 0.2 Then
                                    Angle -= speed / 10
                                    If Angle * 10 > 1 And Angle * 10 < 100 Then
                                        If Angle * 10 < WidthNumeric.Value Then Bias = Angle * 10
                                        If Angle * 10 < StretchNumeric.Value Then Weight = Angle * 10
                                    Else : Weight = 1 : Bias = 1
                                    End If
                                    If Angle < 0.1 Then Angle = 0.1
                                Else : ApplyFrameEffects() : ShowGrid = False
                                End If
                            Else : _scaledValue -= 1
                            End If
                        Else
                            If ShowGrid = False Then
                                If Angle < StretchNumeric.Value / 10 Then
                                    If StretchNumeric.Value / 10 - Angle > speed / 10 Then Angle += speed / 10 Else Angle += StretchNumeric.Value / 10 - Angle
                                    If Angle * 10 < 100 And Angle * 10 > 0.1 Then
                                        If Angle * 10 < WidthNumeric.Value Then Bias = Angle * 10
                                        If Angle * 10 < StretchNumeric.Value Then Weight = Angle * 10
                                    Else : Weight = 100 : Bias = 100
                                    End If
                                Else : ShowGrid = True : _scaledValue = HeightNumeric.Value * 20
                                End If
                            ElseIf _scaledValue = 0 Then
                                If Angle > 0.2 Then
                                    Angle -= speed / 10
                                    If Angle * 10 > 1 And Angle * 10 < 100 Then
                                        If Angle * 10 < WidthNumeric.Value Then Bias = Angle * 10
                                        If Angle * 10 < StretchNumeric.Value Then Weight = Angle * 10
                                    Else : Weight = 1 : Bias = 1
                                    End If
                                    If Angle < 0.1 Then Angle = 0.1
                                Else : ApplyFrameEffects() : ShowGrid = False
                                End If
                            Else : _scaledValue -= 1
                            End If
                        End If
                    End If

                    ' A new bitmap is made on every pass, so each stored frame is its own object.
                    ' Its size comes from the AnimationWidth and AnimationHeight settings rather
                    ' than from the form.
                    BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                    Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                    Dim transform As New Matrix()
                    ' Translate is appended, while Scale and RotateAt use the default prepend
                    ' order. A glyph point is therefore rotated first, then scaled, then shifted,
                    ' and the shift is not scaled. With no rotation, Weight 20, Bias 10 and
                    ' Contrast 5, the point (3, 4) becomes (6, 4) and then (11, 4 - OffsetY).
                    transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                    transform.Scale(Weight / 10, Bias / 10)
                    ' The rotation angle in degrees is read live from OpacityNumeric. The pivot
                    ' point is (GammaValue, OffsetX).
                    transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                    gfx.Transform = transform

                    ' SizeX cycles from 0 to 52, one step per pass. Each completed cycle takes 20
                    ' off the hold counter. A counter of 40 therefore lasts two cycles, and the
                    ' third cycle resets it to 1 and finishes.
                    If EffectSelector.Text = SettingKeys.Decode("6wODv5XDvcO9w47Ev8OK") Then
                        If SizeX >= 52 Then
                            SizeX = 0
                            If _scaledValue <= 0 Then
                                _scaledValue = 1 : ApplyFrameEffects()
                            Else : _scaledValue -= 20
                            End If
                        Else : SizeX += 1
                        End If
                    End If
                    ' The caption is taken from MessageTextBox on every pass, so edits appear in
                    ' the next frame. When PersianDigitsCheckBox is checked, the text first passes
                    ' through Number.ConvertToPersian.
                    Dim caption$
                    If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                    ' The gradient fill advances SizeX from -40 to 90. IsAnimated is True only on
                    ' the pass where SizeX reaches 90 or wraps, and the first effect above waits
                    ' for that. SizeX is shared with the hatch fill and with the effect above, so
                    ' each of them that is active moves it in the same pass.
                    If GradientCheckBox.Checked Then
                        If SizeX >= 90 Then
                            SizeX = -40 : IsAnimated = True
                        Else
                            SizeX += 1 : IsAnimated = False
                            If SizeX >= 90 Then IsAnimated = True
                        End If
                        OverlayBitmap = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        ' The gradient axis runs from (0, -27) to (SizeX, -18). Its horizontal end
                        ' therefore moves with SizeX and makes the colour band sweep across the
                        ' text, while the vertical span stays fixed at 9 pixels.
                        Dim textBrush As New LinearGradientBrush(New Point(0, -27), New Point(SizeX, -18), ShadowColorDialog.Color, HighlightColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                    Else
                        Dim textBrush As New SolidBrush(Color.FromArgb(RedChannel, GreenChannel, BlueChannel))
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                    End If

                    ' The hatch fill runs after the gradient fill and clears the buffer again, so
                    ' it replaces the gradient when both are checked. SizeX counts from 0 to 52,
                    ' and IsAnimated is set on the pass where it reaches 52.
                    If HatchCheckBox.Checked Then
                        If SizeX >= 52 Then
                            SizeX = 0 : IsAnimated = True
                        Else
                            SizeX += 1 : IsAnimated = False
                            If SizeX >= 52 Then IsAnimated = True
                        End If
                        ' The clamp keeps SizeX within 0 to 52, the range of defined HatchStyle
                        ' values, because the gradient fill can leave SizeX anywhere from -40 to
                        ' 90. Each pass therefore draws the text with the next hatch pattern.
                        If SizeX >= 52 Then SizeX = 52
                        If SizeX <= 0 Then SizeX = 0

                        Dim textBrush As New HatchBrush(CType(SizeX, HatchStyle), ShadowColorDialog.Color, HighlightColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                    End If

                    ' For either of these two effect names the caption is drawn again with a solid
                    ' brush in the channel colour. Because gfx.Clear runs first, this replaces any
                    ' gradient or hatch drawn above.
                    If EffectSelector.Text = SettingKeys.Decode("6gWCv87Hvwm6yPfZ4SbmSg==1") _
                        Or EffectSelector.Text = SettingKeys.Decode("67PDv9Dixwm6yPfZ4SbmSg==1") Then
                        Dim textBrush As New SolidBrush(Color.FromArgb(RedChannel, GreenChannel, BlueChannel))
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                    End If
                Else
                    Exit Function
                End If
                ' BufferBitmapA is the destination for the strip effects below. It is created on
                ' every pass, so any pixel an effect does not copy keeps the value of a freshly
                ' created bitmap.
                BufferBitmapA = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)

                ' This strip effect works on 8-pixel-wide column strips, left to right. Columns
                ' before Posterize are copied unchanged. The current strip is copied shifted
                ' vertically by Solarize, which starts at minus the height, so it begins out of
                ' view and slides down into place. Columns after the strip are not copied.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==") Then
                    Dim pixel As Color
                    ' IsNegative acts as a start flag. When it is True, the strip state is set to
                    ' its first position and the flag is cleared, so this only happens on the
                    ' first pass after the flag is raised.
                    If IsNegative = True Then IsNegative = False : Solarize = -BufferBitmapB.Height : Posterize = 0
                    ' Blur indexes rows and Sharpness indexes columns here. Both bitmaps have the
                    ' same size, so the row checks only reject positions that the Solarize offset
                    ' pushes outside the destination.
                    For Blur = 0 To BufferBitmapB.Height - 1
                        For Sharpness = 0 To Posterize - 1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur < BufferBitmapA.Height Then If Blur >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur, pixel)
                        Next
                        ' The last strip may run past the right edge when the width is not a
                        ' multiple of 8, so columns are checked against the width before they are
                        ' read.
                        For Sharpness = Posterize To Posterize + 7
                            If Sharpness < BufferBitmapA.Width Then
                                pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                                If Blur + Solarize < BufferBitmapA.Height Then If Blur + Solarize >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur + Solarize, pixel)
                            End If
                        Next
                    Next
                    ' The strip is settled once Solarize is no longer negative. With height 32 and
                    ' speed 4, Solarize runs -32, -24, -16, -8, 0, so the strip is drawn in 5
                    ' frames before Posterize moves on by 8. After the final strip, Solarize stays
                    ' at 0 and each further pass counts the hold down until the effect finishes.
                    If Solarize >= 0 Then
                        Solarize = 0
                        If Posterize + 8 < BufferBitmapB.Width Then
                            Solarize = -BufferBitmapB.Height : Posterize += 8
                        Else
                            If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                        End If
                    Else : Solarize += speed * 2
                    End If
                    ' BufferBitmapB now refers to the composited strip frame, so the frame stored
                    ' below and any wipe effect that follows use this result. The next pass
                    ' replaces both buffers with new bitmaps.
                    BufferBitmapB = BufferBitmapA
                End If
                ' This is the same left-to-right strip build, but each strip starts one full
                ' height below and rises by speed * 2 per pass until Solarize is no longer
                ' positive.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==2079zsy4wa3zzg==") Then
                    Dim pixel As Color
                    If IsNegative = True Then IsNegative = False : Solarize = BufferBitmapB.Height : Posterize = 0
                    For Blur = 0 To BufferBitmapB.Height - 1
                        For Sharpness = 0 To Posterize - 1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur < BufferBitmapA.Height Then If Blur >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur, pixel)
                        Next
                        For Sharpness = Posterize To Posterize + 7
                            If Sharpness < BufferBitmapA.Width Then
                                pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                                If Blur + Solarize < BufferBitmapA.Height Then If Blur + Solarize >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur + Solarize, pixel)
                            End If
                        Next
                    Next
                    ' If the step does not divide the height, the strip can be drawn once slightly
                    ' above its place before the next strip starts. With height 32 and speed 3,
                    ' Solarize runs 32, 26, 20, 14, 8, 2, -4.
                    If Solarize <= 0 Then
                        If Posterize + 8 < BufferBitmapB.Width Then
                            Posterize += 8 : Solarize = BufferBitmapB.Height
                        Else
                            Solarize = 0
                            If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                        End If
                    Else : Solarize -= speed * 2
                    End If
                    BufferBitmapB = BufferBitmapA
                End If
                ' The strip build runs right to left. Posterize starts at the full width, columns
                ' from Posterize to the right edge are copied unchanged, and the strip covers the
                ' 8 columns just left of Posterize, dropping in from above.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==2078xofNisY1") Then
                    Dim pixel As Color
                    If IsNegative = True Then IsNegative = False : Solarize = -BufferBitmapB.Height : Posterize = BufferBitmapB.Width
                    For Blur = 0 To BufferBitmapB.Height - 1
                        ' This loop is empty on the first pass, because it starts at Width - 1 and
                        ' runs down to Width with Step -1.
                        For Sharpness = BufferBitmapB.Width - 1 To Posterize Step -1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur < BufferBitmapA.Height Then If Blur >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur, pixel)
                        Next
                        ' The strip columns are read without a column check. This holds only while
                        ' Posterize stays at least 8, which the completion test keeps true for the
                        ' walk itself. The starting value, the full width, must also be at least
                        ' 8.
                        For Sharpness = Posterize - 1 To Posterize - 8 Step -1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur + Solarize < BufferBitmapA.Height Then If Blur + Solarize >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur + Solarize, pixel)
                        Next
                    Next
                    ' The effect is done once Posterize - 8 falls below 8. From 16 the last strip
                    ' covers columns 7 to 0, after which Posterize is 8 and the hold counter takes
                    ' over.
                    If Solarize >= 0 Then
                        Solarize = 0
                        If Posterize - 8 >= 8 Then
                            Solarize = -BufferBitmapB.Height : Posterize -= 8
                        Else
                            If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                        End If
                    Else : Solarize += speed * 2
                    End If
                    BufferBitmapB = BufferBitmapA
                End If
                ' This is the right-to-left build with each strip rising from one full height
                ' below. Solarize starts at the height and falls by speed * 2 per pass.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==2078xIDEvhA5yQ==") Then
                    Dim pixel As Color
                    If IsNegative = True Then IsNegative = False : Solarize = BufferBitmapB.Height : Posterize = BufferBitmapB.Width
                    For Blur = 0 To BufferBitmapB.Height - 1
                        For Sharpness = BufferBitmapB.Width - 1 To Posterize Step -1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur < BufferBitmapA.Height Then If Blur >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur, pixel)
                        Next
                        For Sharpness = Posterize - 1 To Posterize - 8 Step -1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur + Solarize < BufferBitmapA.Height Then If Blur + Solarize >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur + Solarize, pixel)
                        Next
                    Next
                    If Solarize <= 0 Then
                        Solarize = 0
                        If Posterize - 8 >= 8 Then
                            Posterize -= 8 : Solarize = BufferBitmapB.Height
                        Else
                            If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                        End If
                    Else : Solarize -= speed * 2
                    End If
                    BufferBitmapB = BufferBitmapA
                End If
                ' Here the strips slide horizontally. Each left-to-right strip starts one full
                ' width to the right, at Sharpness + Solarize, and moves left by speed * 4 per
                ' pass, twice the vertical rate because widths are usually larger than heights.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==2077xY3Du8Y5") Then
                    Dim pixel As Color
                    If IsNegative = True Then IsNegative = False : Solarize = BufferBitmapB.Width : Posterize = 0
                    For Blur = 0 To BufferBitmapB.Height - 1
                        For Sharpness = 0 To Posterize - 1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur < BufferBitmapA.Height Then If Blur >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur, pixel)
                        Next
                        For Sharpness = Posterize To Posterize + 7
                            If Sharpness < BufferBitmapA.Width Then
                                pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                                If Sharpness + Solarize < BufferBitmapA.Width Then
                                    If Sharpness + Solarize >= 0 Then BufferBitmapA.SetPixel(Sharpness + Solarize, Blur, pixel)
                                End If
                            End If
                        Next
                    Next
                    ' On completion Posterize is set to the full width, so every column lies
                    ' before Posterize and is copied unchanged on the remaining hold passes.
                    If Solarize <= 0 Then
                        If Posterize + 8 < BufferBitmapB.Width Then
                            Posterize += 8 : Solarize = BufferBitmapB.Width
                        Else
                            Posterize = BufferBitmapB.Width
                            If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                        End If
                    Else : Solarize -= speed * 4
                    End If
                    BufferBitmapB = BufferBitmapA
                End If
                ' Right-to-left strips slide in from the left. Solarize starts at minus the width,
                ' rises by speed * 4, and the strip is settled once Solarize reaches 0.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==2078xofNisY16KGg7Ls=") Then
                    Dim pixel As Color
                    If IsNegative = True Then IsNegative = False : Solarize = -BufferBitmapB.Width : Posterize = BufferBitmapB.Width
                    For Blur = 0 To BufferBitmapB.Height - 1
                        For Sharpness = BufferBitmapB.Width - 1 To Posterize Step -1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur < BufferBitmapA.Height Then If Blur >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur, pixel)
                        Next
                        For Sharpness = Posterize - 1 To Posterize - 8 Step -1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Sharpness + Solarize < BufferBitmapA.Width Then If Sharpness + Solarize >= 0 Then BufferBitmapA.SetPixel(Sharpness + Solarize, Blur, pixel)
                        Next
                    Next
                    If Solarize >= 0 Then
                        Solarize = 0
                        If Posterize - 8 >= 8 Then
                            Solarize = -BufferBitmapB.Width : Posterize -= 8
                        Else
                            If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                        End If
                    Else : Solarize += speed * 4
                    End If
                    BufferBitmapB = BufferBitmapA
                End If
                ' Right-to-left strips slide in from the right. Solarize starts at the width and
                ' falls by speed * 4 until it is no longer positive.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==2078xIDEvhA16KGg7Ls=") Then
                    Dim pixel As Color
                    If IsNegative = True Then IsNegative = False : Solarize = BufferBitmapB.Width : Posterize = BufferBitmapB.Width
                    For Blur = 0 To BufferBitmapB.Height - 1
                        For Sharpness = BufferBitmapB.Width - 1 To Posterize Step -1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur < BufferBitmapA.Height Then If Blur >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur, pixel)
                        Next
                        For Sharpness = Posterize - 1 To Posterize - 8 Step -1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Sharpness + Solarize < BufferBitmapA.Width Then If Sharpness + Solarize >= 0 Then BufferBitmapA.SetPixel(Sharpness + Solarize, Blur, pixel)
                        Next
                    Next
                    If Solarize <= 0 Then
                        Solarize = 0
                        If Posterize - 8 >= 8 Then
                            Posterize -= 8 : Solarize = BufferBitmapB.Width
                        Else
                            If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                        End If
                    Else : Solarize -= speed * 4
                    End If
                    BufferBitmapB = BufferBitmapA
                End If
                ' Left-to-right strips slide in from the left. Solarize starts at minus the width
                ' and rises by speed * 4 per pass until the strip settles.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==2078x7vEvuA56KGg7Ls=") Then
                    Dim pixel As Color
                    If IsNegative = True Then IsNegative = False : Solarize = -BufferBitmapB.Width : Posterize = 0
                    For Blur = 0 To BufferBitmapB.Height - 1
                        For Sharpness = 0 To Posterize - 1
                            pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                            If Blur < BufferBitmapA.Height Then If Blur >= 0 Then BufferBitmapA.SetPixel(Sharpness, Blur, pixel)
                        Next
                        For Sharpness = Posterize To Posterize + 7
                            If Sharpness < BufferBitmapA.Width Then
                                pixel = BufferBitmapB.GetPixel(Sharpness, Blur)
                                If Sharpness + Solarize < BufferBitmapA.Width Then If Sharpness + Solarize >= 0 Then BufferBitmapA.SetPixel(Sharpness + Solarize, Blur, pixel)
                            End If
                        Next
                    Next
                    If Solarize >= 0 Then
                        Solarize = 0
                        If Posterize + 8 < BufferBitmapB.Width Then
                            Solarize = -BufferBitmapB.Width : Posterize += 8
                        Else
                            If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                        End If
                    Else : Solarize += speed * 4
                    End If
                    BufferBitmapB = BufferBitmapA
                End If

                ' This is an interlaced build. In every block of 8 columns, the first 4 are
                ' shifted down by Solarize and the last 4 by -Solarize. Since Solarize starts at
                ' minus the height, the two halves start out of view at opposite edges and meet in
                ' the middle as Solarize rises to 0.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==vb6/uro1") Then
                    Dim pixel As Color
                    If IsNegative = True Then IsNegative = False : Solarize = -BufferBitmapB.Height
                    For Blur = 0 To BufferBitmapB.Height - 1
                        For Sharpness = 0 To BufferBitmapB.Width - 1 Step 8
                            ' Emboss indexes columns here. The checks on both the source and the
                            ' shifted row let blocks at the right edge and halves that are still
                            ' out of view be skipped instead of failing.
                            For Emboss = Sharpness To Sharpness + 3
                                If Emboss < BufferBitmapB.Width Then
                                    If Emboss >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(Emboss, Blur)
                                        If Blur + Solarize < BufferBitmapA.Height Then If Blur + Solarize >= 0 Then BufferBitmapA.SetPixel(Emboss, Blur + Solarize, pixel)
                                    End If
                                End If
                            Next
                            ' These columns use the opposite sign of the offset, so while Solarize
                            ' is negative they are placed below their true row, mirroring the
                            ' first half of the block.
                            For Emboss = Sharpness + 4 To Sharpness + 7
                                If Emboss < BufferBitmapB.Width Then
                                    If Emboss >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(Emboss, Blur)
                                        If Blur - Solarize < BufferBitmapA.Height Then If Blur - Solarize >= 0 Then BufferBitmapA.SetPixel(Emboss, Blur - Solarize, pixel)
                                    End If
                                End If
                            Next
                        Next
                    Next
                    If Solarize >= 0 Then
                        Solarize = 0 : Posterize = 0
                        If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                    Else
                        ' The last step is clamped so that Solarize lands exactly on 0. With
                        ' height 32 and speed 5 the values run -32, -27 and so on down to -2, then
                        ' 0, and that pass finishes or counts down the hold.
                        If Solarize + speed <= 0 Then Solarize += speed Else Solarize = 0
                    End If
                    BufferBitmapB = BufferBitmapA
                End If
                ' This is the same interlace turned sideways. Blur now walks columns, and rows are
                ' grouped in blocks of 8. The first 4 rows of each block slide in horizontally
                ' from one side and the last 4 from the other, meeting as Solarize rises to 0.
                If EffectSelector.Text = SettingKeys.Decode("vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==vb6/uro2") Then
                    Dim pixel As Color
                    If IsNegative = True Then IsNegative = False : Solarize = -BufferBitmapB.Width
                    For Blur = 0 To BufferBitmapB.Width - 1
                        For Sharpness = 0 To BufferBitmapB.Height - 1 Step 8
                            For Emboss = Sharpness To Sharpness + 3
                                If Emboss < BufferBitmapB.Height Then
                                    If Emboss >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(Blur, Emboss)
                                        If Blur + Solarize < BufferBitmapA.Width Then If Blur + Solarize >= 0 Then BufferBitmapA.SetPixel(Blur + Solarize, Emboss, pixel)
                                    End If
                                End If
                            Next
                            For Emboss = Sharpness + 4 To Sharpness + 7
                                If Emboss < BufferBitmapB.Height Then
                                    If Emboss >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(Blur, Emboss)
                                        If Blur - Solarize < BufferBitmapA.Width Then If Blur - Solarize >= 0 Then BufferBitmapA.SetPixel(Blur - Solarize, Emboss, pixel)
                                    End If
                                End If
                            Next
                        Next
                    Next
                    If Solarize >= 0 Then
                        Solarize = 0 : Posterize = 0
                        If _scaledValue = 0 Then ApplyFrameEffects() Else _scaledValue -= 1
                    Else
                        If Solarize + speed <= 0 Then Solarize += speed Else Solarize = 0
                    End If
                    BufferBitmapB = BufferBitmapA
                End If

                ' This effect renders the whole spin-in in one pass. The scale grows from 0 toward
                ' StretchNumeric and WidthNumeric while the caption turns 30 degrees per frame.
                ' Every frame is stored in Sprites, then hold frames follow, and ApplyFrameEffects
                ' closes it.
                If EffectSelector.Text = SettingKeys.Decode("w4vCicKiw44=1") Then
                    Weight = 0 : Bias = 0
                    Dim growing As Boolean = True
                    While growing = True
                        ' Weight and Bias each move by speed and are clamped onto their control
                        ' values, so both end exactly on them and the equality tests below can
                        ' succeed.
                        If Weight + speed < StretchNumeric.Value Then Weight += speed Else Weight = StretchNumeric.Value
                        If Bias + speed < WidthNumeric.Value Then Bias += speed Else Bias = WidthNumeric.Value
                        If Bias = WidthNumeric.Value Then
                            If Weight = StretchNumeric.Value Then
                                ' The spin stops only when both scales have arrived and turns is a
                                ' multiple of 36, which is a whole number of turns, because the
                                ' angle is turns * 10 degrees. With both targets 20 and speed 5,
                                ' the scales arrive on frame 4 with turns at 9. The loop runs on
                                ' until frame 13, when turns is 36, or 360 degrees.
                                If turns Mod 36 = 0 Then growing = False
                            End If
                        End If
                        If growing = True Then turns += 3
                        ' turns steps by 3, so it lands exactly on 18, which is 180 degrees. Until
                        ' then the pivot drifts one pixel left per frame, and afterwards it drifts
                        ' right. pastMiddle is never cleared in this method, so a later pass
                        ' within the same call keeps drifting right.
                        If turns = 18 Then pastMiddle = True
                        If pastMiddle = False Then pivotX -= 1 Else pivotX += 1
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        ' Unlike the main render, the rotation here comes from turns rather than
                        ' OpacityNumeric. The pivot's horizontal position is pivotX, so the pivot
                        ' moves as the caption spins.
                        transform.RotateAt(turns * 10, New PointF(pivotX, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While

                    ' The hold frames repeat the last spin state, one frame per unit of the hold
                    ' counter, so the caption rests at full size before the cycle is finished.
                    While _scaledValue <> 0
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(turns * 10, New PointF(pivotX, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' This is the reverse of the spin-in. The caption first holds for the whole
                ' counter, still unrotated because spin starts at 0, and then spins while
                ' shrinking to a scale of 1, before ApplyFrameEffects finishes the cycle.
                If EffectSelector.Text = SettingKeys.Decode("w4vCicKicMI=1") Then
                    ' The pivot starts at twice the animation width, well to the right of the
                    ' bitmap, and moves one pixel further right per frame. The caption therefore
                    ' swings around a distant point rather than its own centre.
                    Dim pivot As Short = Settings1.Default.AnimationWidth * 2
                    While _scaledValue <> 0
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(spin * 10, New PointF(pivot, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                        _scaledValue -= 1
                    End While
                    Dim shrinking As Boolean = True
                    While shrinking = True
                        ' The test uses a full speed step but only half of it is subtracted, so
                        ' the value snaps to 1 once it is within speed of it. With Weight 20 and
                        ' speed 4 the values are 18, 16, 14, 12, 10, 8, 6, 4 and then 1.
                        If Weight - speed > 1 Then Weight -= speed / 2 Else Weight = 1
                        If Bias - speed > 1 Then Bias -= speed / 2 Else Bias = 1
                        If Bias = 1 Then
                            If Weight = 1 Then
                                ' As in the spin-in, the loop ends only when both scales are 1 and
                                ' spin is a whole number of turns, so the last frame is upright.
                                If spin Mod 36 = 0 Then shrinking = False
                            End If
                        End If
                        If shrinking = True Then spin += 3
                        pivot += 1
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(spin * 10, New PointF(pivot, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' This is an accelerating drop rendered in one pass. The step toward Tilt is
                ' |(startGap/2 - gap/startGap) * speed / gap|, and it grows as the gap closes.
                ' With startGap 40 and speed 2, the step is about 0.98 when the gap is 39 and
                ' about 3.95 when the gap is 10.
                If EffectSelector.Text = SettingKeys.Decode("w4vzsMOwy74=1") Then
                    Dim startGap As Short = OffsetY - Tilt
                    OffsetY -= 1
                    Dim gap As Integer = OffsetY - Tilt
                    Dim settling As Boolean = True
                    While settling = True
                        If OffsetY > Tilt Then
                            ' The test uses the gap from the previous frame, while the step is
                            ' computed after gap has been refreshed. Any step that would pass Tilt
                            ' is replaced by landing on Tilt.
                            If OffsetY - Math.Abs(((startGap / 2) - (gap / startGap)) * speed / gap) > Tilt Then
                                gap = OffsetY - Tilt
                                OffsetY -= Math.Abs(((startGap / 2) - (gap / startGap)) * speed / gap)
                            Else : OffsetY = Tilt
                            End If
                            ' The hold counter is re-armed on every moving frame, so after landing
                            ' the caption is still drawn for HeightNumeric.Value * 20 frames.
                            UseShadow = True : Processed = OffsetY : _scaledValue = HeightNumeric.Value * 20
                        ElseIf _scaledValue = 0 Then
                            ' After the hold OffsetY jumps to ElapsedTotal and the frame loop
                            ' ends. That last frame is still drawn at the new position before
                            ' ApplyFrameEffects runs.
                            OffsetY = ElapsedTotal : settling = False
                        Else : _scaledValue -= 1
                        End If
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If

                ' Every pass stores the frame it built, including passes that also ran a
                ' multi-frame effect above. The limit 9999 is the highest index written here; at
                ' that count the effect is finished instead.
                If _frameIndex < 9999 Then
                    Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                Else : ApplyFrameEffects()
                End If

                ' This wipe reveals the frame from the bottom up. Each of its AnimationHeight
                ' frames copies rows from the bottom edge up to reach, which grows by speed. The
                ' full frame has just been stored above, so the wipe frames follow it in Sprites.
                If EffectSelector.Text = SettingKeys.Decode("w57Mmpbe") Then
                    Dim pixel As Color
                    Dim reach As Short = 0
                    For pass As Short = 0 To Settings1.Default.AnimationHeight - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For row As Short = 0 To reach
                            For col As Short = 0 To Settings1.Default.AnimationWidth - 1
                                If row < Settings1.Default.AnimationHeight Then
                                    pixel = BufferBitmapB.GetPixel(col, Settings1.Default.AnimationHeight - 1 - row)
                                    ' Only pixels that are not pure black are copied. Black source
                                    ' pixels are left at the new bitmap's initial value, so the
                                    ' wipe carries only the drawn text and any coloured
                                    ' background.
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, Settings1.Default.AnimationHeight - 1 - row, pixel)
                                End If
                            Next
                        Next
                        ' The frame count is fixed at the height, so a speed above 1 makes the
                        ' later frames complete copies. With height 32 and speed 2, every frame
                        ' from the sixteenth on shows all rows. The row check absorbs a reach that
                        ' has passed the height.
                        reach += speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    ' The hold frames redraw the caption with the usual matrix but always in
                    ' ShadowColorDialog.Color, whatever fill or colour effect built the source
                    ' frame.
                    While _scaledValue <> 0
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(TempBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' This is the same reveal from the top edge downward: rows 0 to reach are copied,
                ' and reach grows by speed for AnimationHeight frames before the hold frames.
                If EffectSelector.Text = SettingKeys.Decode("w57FsMauzw==") Then
                    Dim pixel As Color
                    Dim reach As Short = 0
                    For pass As Short = 0 To Settings1.Default.AnimationHeight - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For row As Short = 0 To reach
                            For col As Short = 0 To Settings1.Default.AnimationWidth - 1
                                If row < Settings1.Default.AnimationHeight Then
                                    pixel = BufferBitmapB.GetPixel(col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, row, pixel)
                                End If
                            Next
                        Next
                        reach += speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    While _scaledValue <> 0
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(TempBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' This is the reverse wipe. The hold frames come first, and the last of them
                ' becomes the wipe source. Then rows are removed from the bottom up: each frame
                ' keeps rows 0 to reach, and reach falls from the last row by speed.
                If EffectSelector.Text = SettingKeys.Decode("w64Jx5XOrs2SrMusKQ==") Then
                    Dim pixel As Color
                    Dim reach As Short = Settings1.Default.AnimationHeight - 1
                    ' The hold frames rebuild BufferBitmapB itself, so the wipe below starts from
                    ' the plain shadow-coloured rendering, not from the frame built earlier in
                    ' this pass.
                    While _scaledValue <> 0
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While
                    ' The number of frames equals the height. Once reach drops below 0 the row
                    ' loop does not run, so the remaining frames are empty bitmaps.
                    For pass As Short = 0 To Settings1.Default.AnimationHeight - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For row As Short = 0 To reach
                            For col As Short = 0 To Settings1.Default.AnimationWidth - 1
                                If row < Settings1.Default.AnimationHeight Then
                                    If row >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(col, row)
                                        If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, row, pixel)
                                    End If
                                End If
                            Next
                            rowPasses += 2
                        Next
                        reach -= speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    ApplyFrameEffects()
                End If
                ' After the hold, the frame is erased from the top down. Rows are counted from the
                ' bottom edge, so the kept area shrinks toward the bottom as reach falls.
                If EffectSelector.Text = SettingKeys.Decode("w64Gx5bEnixjsLI=12scysxHEnhA=") Then
                    Dim pixel As Color
                    Dim reach As Short = Settings1.Default.AnimationHeight - 1
                    While _scaledValue <> 0
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While
                    For pass As Short = 0 To Settings1.Default.AnimationHeight - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For row As Short = 0 To reach
                            For col As Short = 0 To Settings1.Default.AnimationWidth - 1
                                If row < Settings1.Default.AnimationHeight Then
                                    If row >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(col, Settings1.Default.AnimationHeight - 1 - row)
                                        If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, Settings1.Default.AnimationHeight - 1 - row, pixel)
                                    End If
                                End If
                            Next
                            colPasses += 2
                        Next
                        reach -= speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    ApplyFrameEffects()
                End If
                ' This reveals columns from the right edge leftward. Each of AnimationWidth frames
                ' copies the rightmost reach + 1 columns, and reach grows by speed.
                If EffectSelector.Text = SettingKeys.Decode("w52zw4A=1") Then
                    Dim pixel As Color
                    Dim reach As Short = 0
                    For pass As Short = 0 To Settings1.Default.AnimationWidth - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For col As Short = 0 To reach
                            For row As Short = 0 To Settings1.Default.AnimationHeight - 1
                                If col < Settings1.Default.AnimationWidth Then
                                    pixel = BufferBitmapB.GetPixel(Settings1.Default.AnimationWidth - 1 - col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(Settings1.Default.AnimationWidth - 1 - col, row, pixel)
                                End If
                            Next
                        Next
                        reach += speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    While _scaledValue <> 0
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(TempBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' This reveals columns from the left edge rightward over AnimationWidth frames,
                ' with reach growing by speed.
                If EffectSelector.Text = SettingKeys.Decode("w5TCqMK9wrA=1") Then
                    Dim pixel As Color
                    Dim reach As Short = 0
                    For pass As Short = 0 To Settings1.Default.AnimationWidth - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For col As Short = 0 To reach
                            For row As Short = 0 To Settings1.Default.AnimationHeight - 1
                                If col < Settings1.Default.AnimationWidth Then
                                    pixel = BufferBitmapB.GetPixel(col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, row, pixel)
                                End If
                            Next
                        Next
                        reach += speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    While _scaledValue <> 0
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(TempBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' After the hold, columns are removed from the right: each frame keeps columns 0
                ' to reach as reach falls by speed, and frames after it drops below 0 are empty.
                If EffectSelector.Text = SettingKeys.Decode("w5TCqMK9w64=1") Then
                    Dim pixel As Color
                    Dim reach As Short = Settings1.Default.AnimationWidth - 1
                    While _scaledValue <> 0
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While
                    For pass As Short = 0 To Settings1.Default.AnimationWidth - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For col As Short = 0 To reach
                            For row As Short = 0 To Settings1.Default.AnimationHeight - 1
                                If col < Settings1.Default.AnimationWidth Then
                                    If col >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(col, row)
                                        If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, row, pixel)
                                    End If
                                End If
                            Next
                        Next
                        reach -= speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    ApplyFrameEffects()
                End If
                ' After the hold, columns are removed from the left: the rightmost columns are
                ' kept, counted from the right edge, and that band narrows by speed per frame.
                If EffectSelector.Text = SettingKeys.Decode("w5TCqMK9w6zDrw==") Then
                    Dim pixel As Color
                    Dim reach As Short = Settings1.Default.AnimationWidth - 1
                    While _scaledValue <> 0
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While
                    For pass As Short = 0 To Settings1.Default.AnimationWidth - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For col As Short = 0 To reach
                            For row As Short = 0 To Settings1.Default.AnimationHeight - 1
                                If col < Settings1.Default.AnimationWidth Then
                                    If col >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(Settings1.Default.AnimationWidth - 1 - col, row)
                                        If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(Settings1.Default.AnimationWidth - 1 - col, row, pixel)
                                    End If
                                End If
                            Next
                        Next
                        reach -= speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    ApplyFrameEffects()
                End If
                ' This opens vertically from the centre. Starting at the middle row, each frame
                ' copies rows from the middle up to reach together with their mirror rows counted
                ' from the bottom, so the band grows outward both ways by speed. It runs for half
                ' the height in frames, then holds.
                If EffectSelector.Text = SettingKeys.Decode("w5LGrcSameU=1") Then
                    Dim pixel As Color
                    ' The division gives a fraction that is rounded when stored in a Short, with
                    ' ties going to the even number. A height of 33 gives 16, and 35 gives 18.
                    Dim reach As Short = Settings1.Default.AnimationHeight / 2
                    For pass As Short = Settings1.Default.AnimationHeight / 2 To Settings1.Default.AnimationHeight - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For row As Short = Settings1.Default.AnimationHeight / 2 To reach
                            For col As Short = 0 To Settings1.Default.AnimationWidth - 1
                                If row < Settings1.Default.AnimationHeight Then
                                    pixel = BufferBitmapB.GetPixel(col, Settings1.Default.AnimationHeight - 1 - row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, Settings1.Default.AnimationHeight - 1 - row, pixel)
                                End If
                                If row < Settings1.Default.AnimationHeight Then
                                    pixel = BufferBitmapB.GetPixel(col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, row, pixel)
                                End If
                            Next
                        Next
                        reach += speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    While _scaledValue <> 0
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(TempBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' After the hold, the frame closes toward the centre. Each frame keeps rows 0 to
                ' reach and their mirror rows at the bottom, and reach falls from just above the
                ' middle by speed.
                If EffectSelector.Text = SettingKeys.Decode("w6PEssWRw4c=1") Then
                    Dim pixel As Color
                    Dim reach As Short = Settings1.Default.AnimationHeight / 2 - 1
                    While _scaledValue <> 0
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While
                    ' The loop bound is half the height inclusive, so there is one frame more than
                    ' the number of rows in the upper half. Frames after reach drops below 0 are
                    ' empty.
                    For pass As Short = 0 To Settings1.Default.AnimationHeight / 2
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For row As Short = 0 To reach
                            For col As Short = 0 To Settings1.Default.AnimationWidth - 1
                                If row < Settings1.Default.AnimationHeight Then
                                    If row >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(col, row)
                                        If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, row, pixel)
                                    End If
                                End If
                                If row < Settings1.Default.AnimationHeight Then
                                    If row >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(col, Settings1.Default.AnimationHeight - 1 - row)
                                        If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, Settings1.Default.AnimationHeight - 1 - row, pixel)
                                    End If
                                End If
                            Next
                        Next
                        reach -= speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    ApplyFrameEffects()
                End If
                ' This opens horizontally from the centre column. Each frame copies columns from
                ' the middle to reach and their mirrors counted from the right edge, and the band
                ' widens by speed for half the width in frames.
                If EffectSelector.Text = SettingKeys.Decode("w5HEpA==") Then
                    Dim pixel As Color
                    Dim reach As Short = Settings1.Default.AnimationWidth / 2
                    For pass As Short = Settings1.Default.AnimationWidth / 2 To Settings1.Default.AnimationWidth - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For col As Short = Settings1.Default.AnimationWidth / 2 To reach
                            For row As Short = 0 To Settings1.Default.AnimationHeight - 1
                                If col < Settings1.Default.AnimationWidth Then
                                    pixel = BufferBitmapB.GetPixel(Settings1.Default.AnimationWidth - 1 - col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(Settings1.Default.AnimationWidth - 1 - col, row, pixel)
                                End If
                                If col < Settings1.Default.AnimationWidth Then
                                    pixel = BufferBitmapB.GetPixel(col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, row, pixel)
                                End If
                            Next
                        Next
                        reach += speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    While _scaledValue <> 0
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(TempBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' After the hold, the frame closes horizontally toward the centre. Columns 0 to
                ' reach and their mirrors from the right edge are kept, and reach falls by speed.
                If EffectSelector.Text = SettingKeys.Decode("w5HEpMK9w4U=1") Then
                    Dim pixel As Color
                    Dim reach As Short = Settings1.Default.AnimationWidth / 2 - 1
                    While _scaledValue <> 0
                        BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(BufferBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = BufferBitmapB : _frameIndex += 1
                    End While
                    For pass As Short = 0 To Settings1.Default.AnimationWidth / 2 - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For col As Short = 0 To reach
                            For row As Short = 0 To Settings1.Default.AnimationHeight - 1
                                If col < Settings1.Default.AnimationWidth Then
                                    If col >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(col, row)
                                        If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, row, pixel)
                                    End If
                                End If
                                If col < Settings1.Default.AnimationWidth Then
                                    If col >= 0 Then
                                        pixel = BufferBitmapB.GetPixel(Settings1.Default.AnimationWidth - 1 - col, row)
                                        If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(Settings1.Default.AnimationWidth - 1 - col, row, pixel)
                                    End If
                                End If
                            Next
                        Next
                        reach -= speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    ApplyFrameEffects()
                End If
                ' This reveals from both side edges inward. Each frame copies columns 0 to reach
                ' and the same count from the right edge, so the two bands meet in the middle once
                ' reach passes half the width.
                If EffectSelector.Text = SettingKeys.Decode("w5HCss+F") Then
                    Dim pixel As Color
                    Dim reach As Short = 0
                    For pass As Short = 0 To Settings1.Default.AnimationWidth - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For col As Short = 0 To reach
                            For row As Short = 0 To Settings1.Default.AnimationHeight - 1
                                If col < Settings1.Default.AnimationWidth Then
                                    pixel = BufferBitmapB.GetPixel(Settings1.Default.AnimationWidth - 1 - col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(Settings1.Default.AnimationWidth - 1 - col, row, pixel)
                                End If
                                If col < Settings1.Default.AnimationWidth Then
                                    pixel = BufferBitmapB.GetPixel(col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(col, row, pixel)
                                End If
                            Next
                        Next
                        reach += speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    While _scaledValue <> 0
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(TempBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' This reveals from the right edge only, with the same column mirroring as the
                ' leftward reveal above. It runs for AnimationWidth frames, then holds.
                If EffectSelector.Text = SettingKeys.Decode("w5HEu8m8") Then
                    Dim pixel As Color
                    Dim reach As Short = 0
                    For pass As Short = 0 To Settings1.Default.AnimationWidth - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For col As Short = 0 To reach
                            For row As Short = 0 To Settings1.Default.AnimationHeight - 1
                                If col < Settings1.Default.AnimationWidth Then
                                    pixel = BufferBitmapB.GetPixel(Settings1.Default.AnimationWidth - 1 - col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(Settings1.Default.AnimationWidth - 1 - col, row, pixel)
                                End If
                            Next
                        Next
                        reach += speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    While _scaledValue <> 0
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(TempBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
                ' This also reveals from the right edge, one frame per column of width with reach
                ' growing by speed. Each frame starts from a new TempBitmapB, so every frame holds
                ' only the columns copied into it.
                If EffectSelector.Text = SettingKeys.Decode("wpqHxtO/wpvDsca4") Then
                    Dim pixel As Color
                    TempBitmapB = BufferBitmapB.Clone(New Rectangle(0, 0, BufferBitmapB.Width, BufferBitmapB.Height), PixelFormat.Format24bppRgb)
                    Dim reach As Short = 0
                    For pass As Short = 0 To Settings1.Default.AnimationWidth - 1
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        For col As Short = 0 To reach
                            For row As Short = 0 To Settings1.Default.AnimationHeight - 1
                                If col < Settings1.Default.AnimationWidth Then
                                    pixel = BufferBitmapB.GetPixel(Settings1.Default.AnimationWidth - 1 - col, row)
                                    If pixel.R > 0 Or pixel.G > 0 Or pixel.B > 0 Then TempBitmapB.SetPixel(Settings1.Default.AnimationWidth - 1 - col, row, pixel)
                                End If
                            Next
                        Next
                        reach += speed
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    Next
                    While _scaledValue <> 0
                        TempBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        Dim gfx As Graphics = Graphics.FromImage(TempBitmapB)
                        Dim transform As New Matrix()
                        transform.Translate(Contrast, -OffsetY, MatrixOrder.Append)
                        transform.Scale(Weight / 10, Bias / 10)
                        transform.RotateAt(OpacityNumeric.Value, New PointF(GammaValue, OffsetX))
                        gfx.Transform = transform
                        Dim caption$
                        If PersianDigitsCheckBox.Checked Then caption = Number.ConvertToPersian(MessageTextBox.Text) Else caption = MessageTextBox.Text
                        Dim textBrush As New SolidBrush(ShadowColorDialog.Color)
                        gfx.Clear(SecondaryColor)
                        gfx.DrawString(caption, New Font(HeadingFontDialog.Font.Name, 16, HeadingFontDialog.Font.Style, GraphicsUnit.Pixel), textBrush, 0, 0)
                        _scaledValue -= 1
                        Sprites(_frameIndex) = TempBitmapB : _frameIndex += 1
                    End While
                    ApplyFrameEffects()
                End If
            End While
        Catch ex As Exception
            ' Any exception ends the loop and the method. The message is shown, and frames already
            ' stored in Sprites are kept.
            MessageBox.Show(ex.Message)
        End Try
    End Function

End Class
