''' <summary>Enumerations of the user interface library.</summary>
Public Class GDeclaration
   ''' <summary>Ids of the global texts in group 1 of msg\GUI.msg; names that mean the same word share its id.</summary>
   Public Enum EGGUIDglobalMessages
      OK
      Cancel
      CmdClear
      Success
      Failed
      EGGBTNOk = OK
      EGUIGMOK = OK
      EGUIcmdOK = OK
      EGIDOK = OK
      EMOK = OK
      EMsgOK = OK
      eButtonOK = OK
      EGMGOK = OK
      EGGUIMCmdOK = OK
      EGGMGM_Accept = OK
      ENGUIValidate = OK
      EGBAcceptKey = OK
      EGGBTNCancel = Cancel
      EGUIcmdCancel = Cancel
      EGIDCancel = Cancel
      EMCancel = Cancel
      EMsgCancel = Cancel
      eButtonCancel = Cancel
      EGMGCancel = Cancel
      EGGUIMCmdCancel = Cancel
      EGGMGM_Cancel = Cancel
      ENGUICancel = Cancel
      EGBCancelKey = Cancel
      EGClose = 5
      EGGClose = 5
      EGGUIDMClose = 5
      EGUClose = 5
      EGDelete = 6
      EGGDelete = 6
      EGGUIDMDelete = 6
      EGUDelete = 6
      EGUIcmdDelete = 6
      EGMGDelete = 6
      EGGUIMCmdDelete = 6
      ENGUIDelete = 6
      EGBDeleteRecordKey = 6
      EGGNew = 7
      EGGUIDMNew = 7
      EGNew = 7
      EGUNew = 7
      EGGopen = 8
      EGOpen = 8
      EGUOpen = 8
      EGUIcmdAdd = 9
      EGMGAdd = 9
      EGGUIMCmdAdd = 9
      ENGUIAdd = 9
      EGBAppendRecordKey = 9
      EGUIcmdEdit = 10
      EGMGModify = 10
      EGGUIMCmdModify = 10
      EGBEditRecordSetKey = 10
      EGGPrint = 11
      EGMGPrint = 11
      EGGUIDMNewFrom = 12
      EGUCreateFrom = 12
      EGGUIDMSelect = 13
      EGUIYes = 14
      EMTrue = 14
      EGIDBOOLEANTRUE = 14
      EGUINo = 15
      EMFalse = 15
      EGIDBOOLEANFALSE = 15
      EGIDQuestionNotSaved = 16
   End Enum

   ''' <summary>The questions GMessageBox asks, as ids of group 2 of GUI.msg; names of one question share its id.</summary>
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
