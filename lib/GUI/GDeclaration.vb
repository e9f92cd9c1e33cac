Public Class GDeclaration
   ''' <summary>
   ''' The common words of the screens, as ids of group 0 of GUI.msg. Names that mean the same word share its id.
   ''' </summary>
   Public Enum EGGUIDglobalMessages
      EGGBTNOk = 1
      EGUIGMOK = 1
      EGUIcmdOK = 1
      EGIDOK = 1
      EMOK = 1
      EMsgOK = 1
      eButtonOK = 1
      EGMGOK = 1
      EGGUIMCmdOK = 1
      EGGMGM_Accept = 1
      ENGUIValidate = 1
      EGBAcceptKey = 1
      EGGBTNCancel = 2
      EGUIcmdCancel = 2
      EGIDCancel = 2
      EMCancel = 2
      EMsgCancel = 2
      eButtonCancel = 2
      EGMGCancel = 2
      EGGUIMCmdCancel = 2
      EGGMGM_Cancel = 2
      ENGUICancel = 2
      EGBCancelKey = 2
      EGClose = 3
      EGGClose = 3
      EGGUIDMClose = 3
      EGUClose = 3
      EGDelete = 4
      EGGDelete = 4
      EGGUIDMDelete = 4
      EGUDelete = 4
      EGUIcmdDelete = 4
      EGMGDelete = 4
      EGGUIMCmdDelete = 4
      ENGUIDelete = 4
      EGBDeleteRecordKey = 4
      EGGNew = 5
      EGGUIDMNew = 5
      EGNew = 5
      EGUNew = 5
      EGGopen = 6
      EGOpen = 6
      EGUOpen = 6
      EGUIcmdAdd = 7
      EGMGAdd = 7
      EGGUIMCmdAdd = 7
      ENGUIAdd = 7
      EGBAppendRecordKey = 7
      EGUIcmdEdit = 8
      EGMGModify = 8
      EGGUIMCmdModify = 8
      EGBEditRecordSetKey = 8
      EGGPrint = 9
      EGMGPrint = 9
      EGGUIDMNewFrom = 10
      EGUCreateFrom = 10
      EGGUIDMSelect = 11
      EGUIYes = 12
      EMTrue = 12
      EGIDBOOLEANTRUE = 12
      EGUINo = 13
      EMFalse = 13
      EGIDBOOLEANFALSE = 13
      EGIDQuestionNotSaved = 14
   End Enum

   ''' <summary>The questions GMessageBox asks, as ids of group 1 of GUI.msg; names of one question share its id.</summary>
   Public Enum ETypeMessageBox
      QUESTION = 0
      EMBYesNo = 0
      EGGBDRMYesNo = 0
      ETMBQuestion = 0
      EMBDelete = 1
      ETBQDelete = 1
      ETMDelete = 1
      ETBModifyCancel = 2
      OKCancel = 3
      YesNoCancel = 4
   End Enum
End Class
