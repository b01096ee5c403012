' Decides whether one node of a markup tree matches a search condition. The node's data holds an
' entry for its kind, and the first kind found picks the text to search. That text is searched
' only when the condition's checkbox for that kind is checked. Tag nodes have no single text
' field, so an opening-tag string is rebuilt from the tag name and its property grid. When called
' directly, the built text is also kept in mTargetString.
Imports MarkupTreeLib.BelvoRo

Public Class AppMarkupNodeSelectClass
    Inherits AppBaseNodeSelectClass

    ''' <summary>
    ''' Returns True only when a branch ran SearchString and it reported a hit, so a kind whose
    ''' checkbox is unchecked never matches.
    ''' </summary>
    Protected Overrides Function CheckConditionSub(vNodeData As VB.DataClass, vConditionData As VB.DataClass, vDirect As Boolean) As Boolean
        ' Collects the tag name first, then one piece per property row in the grid's key order.
        Dim Data As New VB.DataClass
        Dim vFind As Boolean = False
        Dim vTargetString As String = ""

        With vNodeData
            ' A tag node may carry TagType or VirtualTagType, and TagType is used when both exist.
            If (.Exists("TagType")) _
            Or (.Exists("VirtualTagType")) Then
                Dim Key As String
                If .Exists("TagType") Then
                    Key = "TagType"
                Else
                    Key = "VirtualTagType"
                End If
                Dim mTagData As VB.DataClass = .Thread(Key)
                Data.AddData(mTagData.Thread("txtTag").DataValue("Text"), "")
                If mTagData.Exists("grdMarkupProperty") Then
                    Dim mPropertyData As VB.DataClass = mTagData.Thread("grdMarkupProperty").Thread("List")
                    ' Each row holds a name in column 0, a value in column 1 and a flag in column
                    ' 2. For example, ("href","a.htm") gives href="a.htm", ("","x") gives "x", and
                    ' ("checked","","True") gives checked="". A flag other than "True" gives a
                    ' bare checked.
                    For Each ID As String In mPropertyData.Key
                        With mPropertyData.Thread(ID)
                            If .DataValue("0").Length = 0 Then
                                Data.AddData("""" + .DataValue("1") + """", "")
                            ElseIf .DataValue("1").Length = 0 Then
                                If .DataValue("2") = "True" Then
                                    Data.AddData(.DataValue("0") + "=""""", "")
                                Else
                                    Data.AddData(.DataValue("0"), "")
                                End If
                            Else
                                Data.AddData(.DataValue("0") + "=""" + .DataValue("1") + """", "")
                            End If
                        End With
                    Next
                End If
                ' The pieces are wrapped in angle brackets with a space separator, so tag a with
                ' one href row would become <a href="a.htm"> before it is searched.
                vTargetString = "<" + Data.GetAllDataValue(" ") + ">"
                With vConditionData.Thread("chkTag")
                    If .DataValue("Checked") = "True" Then
                        vFind = SearchString(vTargetString, vConditionData)
                    End If
                End With
            ' TopType nodes are left without any search, so they never match.
            ElseIf .Exists("TopType") Then
            ElseIf .Exists("CommentType") Then
                ' Each remaining kind reads the Text of its own text box and follows the same
                ' check-then-search pattern as the tag branch.
                vTargetString = .Thread("CommentType").Thread("txtComment").DataValue("Text")
                With vConditionData.Thread("chkComment")
                    If .DataValue("Checked") = "True" Then
                        vFind = SearchString(vTargetString, vConditionData)
                    End If
                End With
            ElseIf .Exists("InnerScriptType") Then
                vTargetString = .Thread("InnerScriptType").Thread("txtInnerScript").DataValue("Text")
                With vConditionData.Thread("chkInnerScript")
                    If .DataValue("Checked") = "True" Then
                        vFind = SearchString(vTargetString, vConditionData)
                    End If
                End With
            ElseIf .Exists("TextType") Then
                vTargetString = .Thread("TextType").Thread("txtText").DataValue("Text")
                With vConditionData.Thread("chkText")
                    If .DataValue("Checked") = "True" Then
                        vFind = SearchString(vTargetString, vConditionData)
                    End If
                End With
            ElseIf .Exists("ScriptType") Then
                vTargetString = .Thread("ScriptType").Thread("txtScript").DataValue("Text")
                With vConditionData.Thread("chkScript")
                    If .DataValue("Checked") = "True" Then
                        vFind = SearchString(vTargetString, vConditionData)
                    End If
                End With
            ElseIf .Exists("StyleType") Then
                vTargetString = .Thread("StyleType").Thread("txtStyle").DataValue("Text")
                With vConditionData.Thread("chkStyle")
                    If .DataValue("Checked") = "True" Then
                        vFind = SearchString(vTargetString, vConditionData)
                    End If
                End With
            ElseIf .Exists("ExclamationType") Then
                vTargetString = .Thread("ExclamationType").Thread("txtExclamation").DataValue("Text")
                With vConditionData.Thread("chkExclamation")
                    If .DataValue("Checked") = "True" Then
                        vFind = SearchString(vTargetString, vConditionData)
                    End If
                End With
            ElseIf .Exists("QuestionType") Then
                vTargetString = .Thread("QuestionType").Thread("txtQuestion").DataValue("Text")
                With vConditionData.Thread("chkQuestion")
                    If .DataValue("Checked") = "True" Then
                        vFind = SearchString(vTargetString, vConditionData)
                    End If
                End With
            ElseIf .Exists("ConditionalSectionType") Then
                vTargetString = .Thread("ConditionalSectionType").Thread("txtConditionalSection").DataValue("Text")
                With vConditionData.Thread("chkConditionalSection")
                    If .DataValue("Checked") = "True" Then
                        vFind = SearchString(vTargetString, vConditionData)
                    End If
                End With
            End If
        End With

        ' vTargetString is set before the checkbox test, so a direct call records the built text
        ' even when that kind was not searched.
        If vDirect Then
            Me.mTargetString = vTargetString
        End If

        Return vFind
    End Function

End Class
