''' <summary>
''' Names the keys under which product identity and counter settings are stored. Each key is
''' ccTagPrefix followed by an upper-case setting name.
''' </summary>
Friend Module modTags
#Region "Constants for tags for Notes Pages and Custom XML Parts"
   ''' <summary>
   ''' This is vbLf, a lone line feed, not a carriage return and line feed pair.
   ''' </summary>
   Friend Const ccTagSeparator As String = vbLf
   ''' <summary>
   ''' The trailing space matters. Every key below equals this prefix plus its name, but each is
   ''' spelled out in full, so editing the prefix leaves them unchanged.
   ''' </summary>
   Friend Const ccTagPrefix As String = "PRESENTATIONPOINT COUNTERPOINT "
   Friend Const ccProductName As String = "CounterPoint"
   ''' <summary>
   ''' The version is kept as text, not as a number.
   ''' </summary>
   Friend Const ccVersion As String = "2"

   Friend Const ccTagProductName As String = "PRESENTATIONPOINT COUNTERPOINT PRODUCTNAME"
   Friend Const ccTagProductCode As String = "PRESENTATIONPOINT COUNTERPOINT PRODUCTCODE"
   Friend Const ccTagVersion As String = "PRESENTATIONPOINT COUNTERPOINT VERSION"
   Friend Const ccTagLicensedSave As String = "PRESENTATIONPOINT COUNTERPOINT LICENSEDSAVE"
   Friend Const ccTagEvaluationShape As String = "PRESENTATIONPOINT COUNTERPOINT EVALUATIONSHAPE"
   ''' <summary>
   ''' From here on the constant names drop the "Tag" part, but the values still start with the same
   ''' prefix.
   ''' </summary>
   Friend Const ccCounterMinimumValue As String = "PRESENTATIONPOINT COUNTERPOINT COUNTERMINIMUMVALUE"
   Friend Const ccCounterMaximumValue As String = "PRESENTATIONPOINT COUNTERPOINT COUNTERMAXIMUMVALUE"
   Friend Const ccResetCounterWhenSlideShowStarts As String = "PRESENTATIONPOINT COUNTERPOINT RESETCOUNTERWHENSLIDESHOWSTARTS"
   Friend Const ccSaveToDatabase As String = "PRESENTATIONPOINT COUNTERPOINT SAVETODATABASE"
   Friend Const ccDatabase As String = "PRESENTATIONPOINT COUNTERPOINT DATABASE"
   Friend Const ccHideCounterSlidesAfterIdleTime As String = "PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTERIDLETIME"
   Friend Const ccHideCounterSlidesAfter As String = "PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTER"
   Friend Const ccOnUpdateJumpToFirstCounterSlide As String = "PRESENTATIONPOINT COUNTERPOINT ONUPDATEJUMPTOFIRSTCOUNTERSLIDE"
   Friend Const ccPlayNotificationSound As String = "PRESENTATIONPOINT COUNTERPOINT PLAYNOTIFICATIONSOUND"
   Friend Const ccNotificationSound As String = "PRESENTATIONPOINT COUNTERPOINT NOTIFICATIONSOUND"
   Friend Const ccShapeCounterPointEnabled As String = "PRESENTATIONPOINT COUNTERPOINT SHAPECOUNTERPOINTENABLED"
#End Region


End Module
