namespace Resources {
    using System;
    
    
    /// <summary>
    ///   厳密に型指定されたリソース クラスと、キーに一致する文字列を取得するメソッドを含む、リソース ルックアップの
    ///   文字列。
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスが ResGen
    // または Visual Studio のようなツールを使用して自動生成されました。
    // メンバーを追加または削除するには、.ResX ファイルを編集して、/str オプションを指定して
    // ResGen を実行し直すか、または VS プロジェクトをビルドし直します。
    public partial class Content {
        
        /// <summary>
        ///   The local database is not available at this time. Please try again later.
        /// </summary>
        public static string SPT002280 {
            get {
                return ResourceManager.GetString("SPT002280", resourceCulture);
            }
        }
        
        /// <summary>
        ///{0} Rows Exported Successfully.
        /// </summary>
        public static string SPT002281 {
            get {
                return ResourceManager.GetString("SPT002281", resourceCulture);
            }
        }
        
        /// <summary>
        ///{0} is not a valid User ID.
        /// </summary>
        public static string SPT002283 {
            get {
                return ResourceManager.GetString("SPT002283", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Transmissions Share Calculation Complete.
        /// </summary>
        public static string SPT002284 {
            get {
                return ResourceManager.GetString("SPT002284", resourceCulture);
            }
        }
        
        /// <summary>
        ///   This Event ID is corrupt.
        /// </summary>
        public static string SPT002285 {
            get {
                return ResourceManager.GetString("SPT002285", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Shares did not balance for {0}; {1}.
        /// </summary>
        public static string SPT002286 {
            get {
                return ResourceManager.GetString("SPT002286", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Cancellation {0} pending.
        /// </summary>
        public static string SPT002288 {
            get {
                return ResourceManager.GetString("SPT002288", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Cancellation {0} accepted.
        /// </summary>
        public static string SPT002289 {
            get {
                return ResourceManager.GetString("SPT002289", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Cancellation {0} completed.
        /// </summary>
        public static string SPT002290 {
            get {
                return ResourceManager.GetString("SPT002290", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Cancellation {0} declined.
        /// </summary>
        public static string SPT002291 {
            get {
                return ResourceManager.GetString("SPT002291", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event submission is disabled at the moment; please submit after {0}.
        /// </summary>
        public static string SPT002294 {
            get {
                return ResourceManager.GetString("SPT002294", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event disabled for changes or cancellations at the moment; please take action after {0}.
        /// </summary>
        public static string SPT002295 {
            get {
                return ResourceManager.GetString("SPT002295", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event not scheduled for changes or cancellations.
        /// </summary>
        public static string SPT002297 {
            get {
                return ResourceManager.GetString("SPT002297", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Date must be 28th or before any obligation release.
        /// </summary>
        public static string SPT002298 {
            get {
                return ResourceManager.GetString("SPT002298", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Cannot approve cancellation for {0} when {1}.
        /// </summary>
        public static string SPT002299 {
            get {
                return ResourceManager.GetString("SPT002299", resourceCulture);
            }
        }
        
        /// <summary>
        ///   No results found.
        /// </summary>
        public static string SPT002300 {
            get {
                return ResourceManager.GetString("SPT002300", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event transmissions cancellation is disabled for {0}; submit a new cancellation instead.
        /// </summary>
        public static string SPT002301 {
            get {
                return ResourceManager.GetString("SPT002301", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please choose an event that is scheduled for action to proceed.
        /// </summary>
        public static string SPT002302 {
            get {
                return ResourceManager.GetString("SPT002302", resourceCulture);
            }
        }
        
        public static string SPT002303 {
            get {
                return ResourceManager.GetString("SPT002303", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Records not found.
        /// </summary>
        public static string SPT002304 {
            get {
                return ResourceManager.GetString("SPT002304", resourceCulture);
            }
        }
        
        public static string SPT002305 {
            get {
                return ResourceManager.GetString("SPT002305", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Cancellation can not take effect while {0}; can effect later.
        /// </summary>
        public static string SPT002306 {
            get {
                return ResourceManager.GetString("SPT002306", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Cancellation can not effect on {0}; could effect later.
        /// </summary>
        public static string SPT002307 {
            get {
                return ResourceManager.GetString("SPT002307", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Cancellation cannot approve/decline while {0}; could effect later.
        /// </summary>
        public static string SPT002308 {
            get {
                return ResourceManager.GetString("SPT002308", resourceCulture);
            }
        }
        
        /// <summary>
        ///   One or more events disabled for changes/cancellations at the moment; you are encouraged to submit/refresh after {0}.
        /// </summary>
        public static string SPT002309 {
            get {
                return ResourceManager.GetString("SPT002309", resourceCulture);
            }
        }
        
        /// <summary>
        ///Download Started
        /// </summary>
        public static string SPT002310 {
            get {
                return ResourceManager.GetString("SPT002310", resourceCulture);
            }
        }
        
        public static string SPT002311 {
            get {
                return ResourceManager.GetString("SPT002311", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please close applications that might utilize {0} before proceeding.
        /// </summary>
        public static string SPT002312 {
            get {
                return ResourceManager.GetString("SPT002312", resourceCulture);
            }
        }
        
        public static string SPT002313 {
            get {
                return ResourceManager.GetString("SPT002313", resourceCulture);
            }
        }
        
        /// <summary>
        ///   You cannot view shares while {0}.
        /// </summary>
        public static string SPT002314 {
            get {
                return ResourceManager.GetString("SPT002314", resourceCulture);
            }
        }
        
        public static string SPT002315 {
            get {
                return ResourceManager.GetString("SPT002315", resourceCulture);
            }
        }
        
        /// <summary>
        ///   You cannot update shares while {0}.
        /// </summary>
        public static string SPT002316 {
            get {
                return ResourceManager.GetString("SPT002316", resourceCulture);
            }
        }
        
        public static string SPT002317 {
            get {
                return ResourceManager.GetString("SPT002317", resourceCulture);
            }
        }
        
        /// <summary>
        ///   No shares found associated with this event.
        /// </summary>
        public static string SPT002318 {
            get {
                return ResourceManager.GetString("SPT002318", resourceCulture);
            }
        }
        
        public static string SPT002319 {
            get {
                return ResourceManager.GetString("SPT002319", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Shares balanced.
        /// </summary>
        public static string SPT002321 {
            get {
                return ResourceManager.GetString("SPT002321", resourceCulture);
            }
        }
        
        public static string SPT002326 {
            get {
                return ResourceManager.GetString("SPT002326", resourceCulture);
            }
        }
        
        public static string SPT002327 {
            get {
                return ResourceManager.GetString("SPT002327", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Shares breakdown has changed.
        /// </summary>
        public static string SPT002328 {
            get {
                return ResourceManager.GetString("SPT002328", resourceCulture);
            }
        }
        
        public static string SPT002329 {
            get {
                return ResourceManager.GetString("SPT002329", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Could not update the shares; contact your administrator.
        /// </summary>
        public static string SPT002330 {
            get {
                return ResourceManager.GetString("SPT002330", resourceCulture);
            }
        }
        
        public static string SPT002331 {
            get {
                return ResourceManager.GetString("SPT002331", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Shares update saved.
        /// </summary>
        public static string SPT002332 {
            get {
                return ResourceManager.GetString("SPT002332", resourceCulture);
            }
        }
        
        public static string SPT002333 {
            get {
                return ResourceManager.GetString("SPT002333", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Could not update the shares while creating new Schedules.
        /// </summary>
        public static string SPT002334 {
            get {
                return ResourceManager.GetString("SPT002334", resourceCulture);
            }
        }
        
        public static string SPT002335 {
            get {
                return ResourceManager.GetString("SPT002335", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event not submitted or Event not loaded, please refresh and try again.
        /// </summary>
        public static string SPT002337 {
            get {
                return ResourceManager.GetString("SPT002337", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event is not submitted yet. You cannot delete a MasterSchedule that is not submitted.
        /// </summary>
        public static string SPT002338 {
            get {
                return ResourceManager.GetString("SPT002338", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Processing took too long. There seems to be an issue with the server, please contact your administrator.
        /// </summary>
        public static string SPT002339 {
            get {
                return ResourceManager.GetString("SPT002339", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Records not found for {0} request.
        /// </summary>
        public static string SPT002340 {
            get {
                return ResourceManager.GetString("SPT002340", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} approved successfully.
        /// </summary>
        public static string SPT002341 {
            get {
                return ResourceManager.GetString("SPT002341", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} declined successfully.
        /// </summary>
        public static string SPT002342 {
            get {
                return ResourceManager.GetString("SPT002342", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please enter correct start date and time.
        /// </summary>
        public static string SPT002343 {
            get {
                return ResourceManager.GetString("SPT002343", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please enter correct end date and time.
        /// </summary>
        public static string SPT002344 {
            get {
                return ResourceManager.GetString("SPT002344", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please upload an XML file to proceed.
        /// </summary>
        public static string SPT002345 {
            get {
                return ResourceManager.GetString("SPT002345", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please choose one or more events to proceed.
        /// </summary>
        public static string SPT002346 {
            get {
                return ResourceManager.GetString("SPT002346", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Submit transmission is initiated successfully.
        /// </summary>
        public static string SPT002347 {
            get {
                return ResourceManager.GetString("SPT002347", resourceCulture);
            }
        }
        
        /// <summary>
        ///   You cannot use this option when {0}.
        /// </summary>
        public static string SPT002348 {
            get {
                return ResourceManager.GetString("SPT002348", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Transmission updates saved successfully.
        /// </summary>
        public static string SPT002349 {
            get {
                return ResourceManager.GetString("SPT002349", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0}
        /// </summary>
        public static string SPT002350 {
            get {
                return ResourceManager.GetString("SPT002350", resourceCulture);
            }
        }
        
        /// <summary>
        ///   There are some Events that are disabled for modification or cancel. Not all the Events were updated.
        /// </summary>
        public static string SPT002351 {
            get {
                return ResourceManager.GetString("SPT002351", resourceCulture);
            }
        }
        
        public static string SPT002352 {
            get {
                return ResourceManager.GetString("SPT002352", resourceCulture);
            }
        }
        
        public static string SPT002353 {
            get {
                return ResourceManager.GetString("SPT002353", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Calendar import completed successfully.
        /// </summary>
        public static string SPT002354 {
            get {
                return ResourceManager.GetString("SPT002354", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Import stopped while processing. Some events may have been processed and some may not.
        /// </summary>
        public static string SPT002355 {
            get {
                return ResourceManager.GetString("SPT002355", resourceCulture);
            }
        }
        
        public static string SPT002357 {
            get {
                return ResourceManager.GetString("SPT002357", resourceCulture);
            }
        }
        
        /// <summary>
        ///   End Date must be after Start Date.
        /// </summary>
        public static string SPT002358 {
            get {
                return ResourceManager.GetString("SPT002358", resourceCulture);
            }
        }
        
        public static string SPT002359 {
            get {
                return ResourceManager.GetString("SPT002359", resourceCulture);
            }
        }
        
        /// <summary>
        ///   An unknown error has occurred during the import of Calendar data
        ///  updates, add events or cancel events processing.
        ///  Some events may have been processed and some may not.
        /// </summary>
        public static string SPT002360 {
            get {
                return ResourceManager.GetString("SPT002360", resourceCulture);
            }
        }
        
        public static string SPT002361 {
            get {
                return ResourceManager.GetString("SPT002361", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Verify Data process completed successfully.
        /// </summary>
        public static string SPT002363 {
            get {
                return ResourceManager.GetString("SPT002363", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Verify Data process failed. Some testcases may be processed and some may not.
        /// </summary>
        public static string SPT002364 {
            get {
                return ResourceManager.GetString("SPT002364", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Obligations active program/dayparts have changed, run import again after Hardprod saves.
        /// </summary>
        public static string SPT002365 {
            get {
                return ResourceManager.GetString("SPT002365", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event Guide is disabled at the moment; you are encouraged to refresh or try after {0}.
        /// </summary>
        public static string SPT002366 {
            get {
                return ResourceManager.GetString("SPT002366", resourceCulture);
            }
        }
        
        /// <summary>
        ///   User is not authorized.
        /// </summary>
        public static string SPT002367 {
            get {
                return ResourceManager.GetString("SPT002367", resourceCulture);
            }
        }
        
        /// <summary>
        ///   SES reports updated successfully.
        /// </summary>
        public static string SPT002368 {
            get {
                return ResourceManager.GetString("SPT002368", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} request accepted, currently being processed.
        /// </summary>
        public static string SPT002369 {
            get {
                return ResourceManager.GetString("SPT002369", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} request completed.
        /// </summary>
        public static string SPT002370 {
            get {
                return ResourceManager.GetString("SPT002370", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} request already completed.
        /// </summary>
        public static string SPT002371 {
            get {
                return ResourceManager.GetString("SPT002371", resourceCulture);
            }
        }
        
        /// <summary>
        ///   There are some events that have reported ADRs that do not have shares. Please check the watchfile.
        /// </summary>
        public static string SPT002372 {
            get {
                return ResourceManager.GetString("SPT002372", resourceCulture);
            }
        }
        
        public static string SPT002373 {
            get {
                return ResourceManager.GetString("SPT002373", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please enter FROM time.
        /// </summary>
        public static string SPT002376 {
            get {
                return ResourceManager.GetString("SPT002376", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please enter TO time.
        /// </summary>
        public static string SPT002377 {
            get {
                return ResourceManager.GetString("SPT002377", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} altered.
        /// </summary>
        public static string SPT002378 {
            get {
                return ResourceManager.GetString("SPT002378", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Could not proceed with the changes while processing.
        /// </summary>
        public static string SPT002379 {
            get {
                return ResourceManager.GetString("SPT002379", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} request canceled successfully.
        /// </summary>
        public static string SPT002380 {
            get {
                return ResourceManager.GetString("SPT002380", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please enter correct time.
        /// </summary>
        public static string SPT002382 {
            get {
                return ResourceManager.GetString("SPT002382", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please enter xml top node.
        /// </summary>
        public static string SPT002384 {
            get {
                return ResourceManager.GetString("SPT002384", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please enter xml child node.
        /// </summary>
        public static string SPT002385 {
            get {
                return ResourceManager.GetString("SPT002385", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Server error, contact administrator.
        /// </summary>
        public static string SPT002386 {
            get {
                return ResourceManager.GetString("SPT002386", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Data source {0} saved successfully.
        /// </summary>
        public static string SPT002387 {
            get {
                return ResourceManager.GetString("SPT002387", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Data source {0} could not be saved, contact administrator.
        /// </summary>
        public static string SPT002388 {
            get {
                return ResourceManager.GetString("SPT002388", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} deleted from library.
        /// </summary>
        public static string SPT002389 {
            get {
                return ResourceManager.GetString("SPT002389", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} could not be deleted from library.
        /// </summary>
        public static string SPT002390 {
            get {
                return ResourceManager.GetString("SPT002390", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Invalid data source {0}.
        /// </summary>
        public static string SPT002392 {
            get {
                return ResourceManager.GetString("SPT002392", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Availability range set to NONE, all particpating stations would carry {0}.
        /// </summary>
        public static string SPT002393 {
            get {
                return ResourceManager.GetString("SPT002393", resourceCulture);
            }
        }
        
        public static string SPT002394 {
            get {
                return ResourceManager.GetString("SPT002394", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event Provider Code '{0}' does not exist. Please check the shares file.
        /// </summary>
        public static string SPT002395 {
            get {
                return ResourceManager.GetString("SPT002395", resourceCulture);
            }
        }
        
        public static string SPT002396 {
            get {
                return ResourceManager.GetString("SPT002396", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Syndication territories have changed, {0} will be submitted.
        /// </summary>
        public static string SPT002397 {
            get {
                return ResourceManager.GetString("SPT002397", resourceCulture);
            }
        }
        
        public static string SPT002398 {
            get {
                return ResourceManager.GetString("SPT002398", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Blackout Range set to NONE. Messages will not be created for Stations receiving {0}.
        /// </summary>
        public static string SPT002399 {
            get {
                return ResourceManager.GetString("SPT002399", resourceCulture);
            }
        }
        
        public static string SPT002400 {
            get {
                return ResourceManager.GetString("SPT002400", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event already processed, please use changes to initiate additional updates.
        /// </summary>
        public static string SPT002401 {
            get {
                return ResourceManager.GetString("SPT002401", resourceCulture);
            }
        }
        
        public static string SPT002402 {
            get {
                return ResourceManager.GetString("SPT002402", resourceCulture);
            }
        }
        
        public static string SPT002403 {
            get {
                return ResourceManager.GetString("SPT002403", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Start and End Local times must be on 30 minute boundaries, e.g. 1:00 PM, 3:30 PM etc.
        /// </summary>
        public static string SPT002404 {
            get {
                return ResourceManager.GetString("SPT002404", resourceCulture);
            }
        }
        
        public static string SPT002405 {
            get {
                return ResourceManager.GetString("SPT002405", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event Out of Blackout Window. Event submission will result in Event Guide Cancel messages to stations receiving {0}.
        /// </summary>
        public static string SPT002406 {
            get {
                return ResourceManager.GetString("SPT002406", resourceCulture);
            }
        }
        
        public static string SPT002407 {
            get {
                return ResourceManager.GetString("SPT002407", resourceCulture);
            }
        }
        
        /// <summary>
        ///   This request submitted for verification, {0} not yet verified.
        /// </summary>
        public static string SPT002408 {
            get {
                return ResourceManager.GetString("SPT002408", resourceCulture);
            }
        }
        
        public static string SPT002409 {
            get {
                return ResourceManager.GetString("SPT002409", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Blackout Range is too narrow for some or all stations, SES would try to produce settlements on more stations.
        /// </summary>
        public static string SPT002410 {
            get {
                return ResourceManager.GetString("SPT002410", resourceCulture);
            }
        }
        
        public static string SPT002411 {
            get {
                return ResourceManager.GetString("SPT002411", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Local Platform Languages table is in an invalid state. Please contact your administrator.
        /// </summary>
        public static string SPT002412 {
            get {
                return ResourceManager.GetString("SPT002412", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} can only be for Airing Events not Availabilities.
        /// </summary>
        public static string SPT002413 {
            get {
                return ResourceManager.GetString("SPT002413", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} must be for an event before the Start Date.
        /// </summary>
        public static string SPT002414 {
            get {
                return ResourceManager.GetString("SPT002414", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please fix {0} before proceeding.
        /// </summary>
        public static string SPT002415 {
            get {
                return ResourceManager.GetString("SPT002415", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} seems to be out of range. Please fix before proceeding.
        /// </summary>
        public static string SPT002416 {
            get {
                return ResourceManager.GetString("SPT002416", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please add alteration data before proceeding.
        /// </summary>
        public static string SPT002417 {
            get {
                return ResourceManager.GetString("SPT002417", resourceCulture);
            }
        }
        
        public static string SPT002418 {
            get {
                return ResourceManager.GetString("SPT002418", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Selected {0} was expired at the time of the event.
        /// </summary>
        public static string SPT002419 {
            get {
                return ResourceManager.GetString("SPT002419", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Selected {0} not effective for event dates.
        /// </summary>
        public static string SPT002420 {
            get {
                return ResourceManager.GetString("SPT002420", resourceCulture);
            }
        }
        
        /// <summary>
        ///   CASH_DEAL_DTLS for market_id = {0} does not exist!
        /// </summary>
        public static string SPT002421 {
            get {
                return ResourceManager.GetString("SPT002421", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Irregular Programming team could not be ascertained, team needs to be verified again.
        /// </summary>
        public static string SPT002422 {
            get {
                return ResourceManager.GetString("SPT002422", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sports verified team {0} could not be attributed with this Affiliate, team needs to be verified again.
        /// </summary>
        public static string SPT002423 {
            get {
                return ResourceManager.GetString("SPT002423", resourceCulture);
            }
        }
        
        /// <summary>
        ///   IP Events can only be for Local Programmer to change, please leave Station Programmer blank.
        /// </summary>
        public static string SPT002424 {
            get {
                return ResourceManager.GetString("SPT002424", resourceCulture);
            }
        }
        
        /// <summary>
        ///   IP run-out flag set incorrectly for the event.
        /// </summary>
        public static string SPT002425 {
            get {
                return ResourceManager.GetString("SPT002425", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} cannot be “N” if the event is aired in part or whole other than as reported.
        /// </summary>
        public static string SPT002426 {
            get {
                return ResourceManager.GetString("SPT002426", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Obligation not negotiated for {0}.
        /// </summary>
        public static string SPT002427 {
            get {
                return ResourceManager.GetString("SPT002427", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Obligation not available for {0}.
        /// </summary>
        public static string SPT002428 {
            get {
                return ResourceManager.GetString("SPT002428", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Product code could not be ascertained for product {0}; product needs to be verified again.
        /// </summary>
        public static string SPT002429 {
            get {
                return ResourceManager.GetString("SPT002429", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Product verified but could not be attributed to this affiliate.
        /// </summary>
        public static string SPT002430 {
            get {
                return ResourceManager.GetString("SPT002430", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} cannot be N if the event is aired as promo without a cash deal.
        /// </summary>
        public static string SPT002431 {
            get {
                return ResourceManager.GetString("SPT002431", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} cannot be Y if the event is not aired at all.
        /// </summary>
        public static string SPT002432 {
            get {
                return ResourceManager.GetString("SPT002432", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} cannot be Y if the event is aired as reported.
        /// </summary>
        public static string SPT002433 {
            get {
                return ResourceManager.GetString("SPT002433", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} cannot be N if the event is aired in time other than as reported.
        /// </summary>
        public static string SPT002434 {
            get {
                return ResourceManager.GetString("SPT002434", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} is not booked although the event was aired in time other than as reported.
        /// </summary>
        public static string SPT002435 {
            get {
                return ResourceManager.GetString("SPT002435", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Non-content library product cannot be N-Network for an event cleared as N-Network.
        /// </summary>
        public static string SPT002436 {
            get {
                return ResourceManager.GetString("SPT002436", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Non-content library cash deal cannot be preempted, tape required to verify.
        /// </summary>
        public static string SPT002437 {
            get {
                return ResourceManager.GetString("SPT002437", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Shares verified for a MFL Event {0} when {0} is null, shares need to be verified again.
        /// </summary>
        public static string SPT002438 {
            get {
                return ResourceManager.GetString("SPT002438", resourceCulture);
            }
        }
        
        public static string SPT002439 {
            get {
                return ResourceManager.GetString("SPT002439", resourceCulture);
            }
        }
        
        public static string SPT002440 {
            get {
                return ResourceManager.GetString("SPT002440", resourceCulture);
            }
        }
        
        public static string SPT002441 {
            get {
                return ResourceManager.GetString("SPT002441", resourceCulture);
            }
        }
        
        public static string SPT002442 {
            get {
                return ResourceManager.GetString("SPT002442", resourceCulture);
            }
        }
        
        public static string SPT002443 {
            get {
                return ResourceManager.GetString("SPT002443", resourceCulture);
            }
        }
        
        public static string SPT002444 {
            get {
                return ResourceManager.GetString("SPT002444", resourceCulture);
            }
        }
        
        public static string SPT002445 {
            get {
                return ResourceManager.GetString("SPT002445", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Syndicator-owned, syndicator-programmed team should have a syndication territory.
        /// </summary>
        public static string SPT002446 {
            get {
                return ResourceManager.GetString("SPT002446", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event Start time changed.
        /// </summary>
        public static string SPT002447 {
            get {
                return ResourceManager.GetString("SPT002447", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event End time changed.
        /// </summary>
        public static string SPT002448 {
            get {
                return ResourceManager.GetString("SPT002448", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Spec shows Event Category as {0}; it has been overridden on tape as {1}.
        /// </summary>
        public static string SPT002449 {
            get {
                return ResourceManager.GetString("SPT002449", resourceCulture);
            }
        }
        
        /// <summary>
        ///   There is no such Direct Response Campaign for {0}.
        /// </summary>
        public static string SPT002450 {
            get {
                return ResourceManager.GetString("SPT002450", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Please delete excess Direct Response Campaigns.
        /// </summary>
        public static string SPT002451 {
            get {
                return ResourceManager.GetString("SPT002451", resourceCulture);
            }
        }
        
        public static string SPT002452 {
            get {
                return ResourceManager.GetString("SPT002452", resourceCulture);
            }
        }
        
        /// <summary>
        ///   A secondary team on this station could not be ascertained, team needs to be verified again.
        /// </summary>
        public static string SPT002454 {
            get {
                return ResourceManager.GetString("SPT002454", resourceCulture);
            }
        }
        
        /// <summary>
        ///   There is no Secondary or Game Programmer setup for this station on {0}.
        /// </summary>
        public static string SPT002455 {
            get {
                return ResourceManager.GetString("SPT002455", resourceCulture);
            }
        }
        
        /// <summary>
        ///   More than 2 secondary teams cannot be attributed with this station, only 2 will be kept.
        /// </summary>
        public static string SPT002456 {
            get {
                return ResourceManager.GetString("SPT002456", resourceCulture);
            }
        }
        
        public static string SPT002457 {
            get {
                return ResourceManager.GetString("SPT002457", resourceCulture);
            }
        }
        
        public static string SPT002458 {
            get {
                return ResourceManager.GetString("SPT002458", resourceCulture);
            }
        }
        
        public static string SPT002459 {
            get {
                return ResourceManager.GetString("SPT002459", resourceCulture);
            }
        }
        
        public static string SPT002460 {
            get {
                return ResourceManager.GetString("SPT002460", resourceCulture);
            }
        }
        
        /// <summary>
        ///   MRR Shares exist for {0}.  Extreme caution is suggested.
        /// </summary>
        public static string SPT002461 {
            get {
                return ResourceManager.GetString("SPT002461", resourceCulture);
            }
        }
        
        public static string SPT002462 {
            get {
                return ResourceManager.GetString("SPT002462", resourceCulture);
            }
        }
        
        /// <summary>
        ///   There seem to be 2 opposite directionality areas: affiliate is {0}, blackout is {1}.
        /// </summary>
        public static string SPT002463 {
            get {
                return ResourceManager.GetString("SPT002463", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Reschedule Type : {0}.
        /// </summary>
        public static string SPT002464 {
            get {
                return ResourceManager.GetString("SPT002464", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event was previously outside of obligation.
        /// </summary>
        public static string SPT002465 {
            get {
                return ResourceManager.GetString("SPT002465", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event modification adds new Program, cleared Shares will need to be re-verified or updated.
        /// </summary>
        public static string SPT002466 {
            get {
                return ResourceManager.GetString("SPT002466", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Requesting attempts available for {0}.
        /// </summary>
        public static string SPT002467 {
            get {
                return ResourceManager.GetString("SPT002467", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} Type must be '{1}'.
        /// </summary>
        public static string SPT002468 {
            get {
                return ResourceManager.GetString("SPT002468", resourceCulture);
            }
        }
        
        /// <summary>
        ///   This event is already cancelled.
        /// </summary>
        public static string SPT002469 {
            get {
                return ResourceManager.GetString("SPT002469", resourceCulture);
            }
        }
        
        /// <summary>
        ///   There is no such MFL for Event Identifier = {0}.
        /// </summary>
        public static string SPT002470 {
            get {
                return ResourceManager.GetString("SPT002470", resourceCulture);
            }
        }
        
        /// <summary>
        ///   The station status {0} may be invalid please ensure it is correct.
        /// </summary>
        public static string SPT002471 {
            get {
                return ResourceManager.GetString("SPT002471", resourceCulture);
            }
        }
        
        /// <summary>
        ///   An obligation could not be found for {0}.
        /// </summary>
        public static string SPT002472 {
            get {
                return ResourceManager.GetString("SPT002472", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Multiple conflicting events found, no action taken.
        /// </summary>
        public static string SPT002473 {
            get {
                return ResourceManager.GetString("SPT002473", resourceCulture);
            }
        }
        
        /// <summary>
        ///   An event could not be found to update.
        /// </summary>
        public static string SPT002474 {
            get {
                return ResourceManager.GetString("SPT002474", resourceCulture);
            }
        }
        
        public static string SPT002475 {
            get {
                return ResourceManager.GetString("SPT002475", resourceCulture);
            }
        }
        
        public static string SPT002476 {
            get {
                return ResourceManager.GetString("SPT002476", resourceCulture);
            }
        }
        
        /// <summary>
        ///   One or more stations are status Terminated/ Sold etc. No Messages will be created for availabilities or airings.
        /// </summary>
        public static string SPT002477 {
            get {
                return ResourceManager.GetString("SPT002477", resourceCulture);
            }
        }
        
        /// <summary>
        ///   This event referred already exists.
        /// </summary>
        public static string SPT002478 {
            get {
                return ResourceManager.GetString("SPT002478", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Station status {0} of one or more stations in spec appear to be invalid, please ensure it is correct.
        /// </summary>
        public static string SPT002479 {
            get {
                return ResourceManager.GetString("SPT002479", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Availability Start Date does not match Event Start date in header.
        /// </summary>
        public static string SPT002480 {
            get {
                return ResourceManager.GetString("SPT002480", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Availability End Date does not match Event End date in header.
        /// </summary>
        public static string SPT002481 {
            get {
                return ResourceManager.GetString("SPT002481", resourceCulture);
            }
        }
        
        /// <summary>
        ///   FX team should not have a syndication territory leakage filter.
        /// </summary>
        public static string SPT002482 {
            get {
                return ResourceManager.GetString("SPT002482", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event Archived/Not found.
        /// </summary>
        public static string SPT002483 {
            get {
                return ResourceManager.GetString("SPT002483", resourceCulture);
            }
        }
        
        public static string SPT002484 {
            get {
                return ResourceManager.GetString("SPT002484", resourceCulture);
            }
        }
        
        public static string SPT002485 {
            get {
                return ResourceManager.GetString("SPT002485", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} can not be null for this type of event.
        /// </summary>
        public static string SPT002486 {
            get {
                return ResourceManager.GetString("SPT002486", resourceCulture);
            }
        }
        
        /// <summary>
        ///   No obligation was found during export.
        /// </summary>
        public static string SPT002487 {
            get {
                return ResourceManager.GetString("SPT002487", resourceCulture);
            }
        }
        
        public static string SPT002488 {
            get {
                return ResourceManager.GetString("SPT002488", resourceCulture);
            }
        }
        
        public static string SPT002489 {
            get {
                return ResourceManager.GetString("SPT002489", resourceCulture);
            }
        }
        
        public static string SPT002490 {
            get {
                return ResourceManager.GetString("SPT002490", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Unsold but sellable or irregularly programmed time sold as local cash, picture stretched with nonprogram content outside obligation.
        /// </summary>
        public static string SPT002491 {
            get {
                return ResourceManager.GetString("SPT002491", resourceCulture);
            }
        }
        
        public static string SPT002492 {
            get {
                return ResourceManager.GetString("SPT002492", resourceCulture);
            }
        }
        
        public static string SPT002493 {
            get {
                return ResourceManager.GetString("SPT002493", resourceCulture);
            }
        }
        
        public static string SPT002494 {
            get {
                return ResourceManager.GetString("SPT002494", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Syndicated team with no specified syndication territory, syndication territory will be set to NtS.
        /// </summary>
        public static string SPT002495 {
            get {
                return ResourceManager.GetString("SPT002495", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Spec shows cash deal, no aired deal found during verification; please inquire with sales and/or alteration files.
        /// </summary>
        public static string SPT002496 {
            get {
                return ResourceManager.GetString("SPT002496", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Carriage not negotiated for {0}, {1} is being verified as aired with no cash deal.
        /// </summary>
        public static string SPT002497 {
            get {
                return ResourceManager.GetString("SPT002497", resourceCulture);
            }
        }
        
        /// <summary>
        ///   The Station Programmer has not aired an event in a format that would qualify as a primary block by current 2C Rules or their successor.
        /// </summary>
        public static string SPT002498 {
            get {
                return ResourceManager.GetString("SPT002498", resourceCulture);
            }
        }
        
        /// <summary>
        ///   The Category of the event does not allow this opportunity for reschedule.
        /// </summary>
        public static string SPT002499 {
            get {
                return ResourceManager.GetString("SPT002499", resourceCulture);
            }
        }
        
        public static string SPT002500 {
            get {
                return ResourceManager.GetString("SPT002500", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Duration of Event seems to be excessive.
        /// </summary>
        public static string SPT002501 {
            get {
                return ResourceManager.GetString("SPT002501", resourceCulture);
            }
        }
        
        public static string SPT002502 {
            get {
                return ResourceManager.GetString("SPT002502", resourceCulture);
            }
        }
        
        public static string SPT002503 {
            get {
                return ResourceManager.GetString("SPT002503", resourceCulture);
            }
        }
        
        public static string SPT002504 {
            get {
                return ResourceManager.GetString("SPT002504", resourceCulture);
            }
        }
        
        public static string SPT002508 {
            get {
                return ResourceManager.GetString("SPT002508", resourceCulture);
            }
        }
        
        public static string SPT002509 {
            get {
                return ResourceManager.GetString("SPT002509", resourceCulture);
            }
        }
        
        public static string SPT002510 {
            get {
                return ResourceManager.GetString("SPT002510", resourceCulture);
            }
        }
        
        public static string SPT002511 {
            get {
                return ResourceManager.GetString("SPT002511", resourceCulture);
            }
        }
        
        public static string SPT002513 {
            get {
                return ResourceManager.GetString("SPT002513", resourceCulture);
            }
        }
        
        public static string SPT002514 {
            get {
                return ResourceManager.GetString("SPT002514", resourceCulture);
            }
        }
        
        public static string SPT002515 {
            get {
                return ResourceManager.GetString("SPT002515", resourceCulture);
            }
        }
        
        public static string SPT002516 {
            get {
                return ResourceManager.GetString("SPT002516", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Deadline policies indicate no MRR/EMRR is required.
        /// </summary>
        public static string SPT002517 {
            get {
                return ResourceManager.GetString("SPT002517", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Deadline policy only requires an EMRR if rating is below 3.5.
        /// </summary>
        public static string SPT002518 {
            get {
                return ResourceManager.GetString("SPT002518", resourceCulture);
            }
        }
        
        public static string SPT002519 {
            get {
                return ResourceManager.GetString("SPT002519", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Could not transmit Messages; contact your administrator.
        /// </summary>
        public static string SPT002520 {
            get {
                return ResourceManager.GetString("SPT002520", resourceCulture);
            }
        }
        
        public static string SPT002521 {
            get {
                return ResourceManager.GetString("SPT002521", resourceCulture);
            }
        }
        
        public static string SPT002522 {
            get {
                return ResourceManager.GetString("SPT002522", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Multiple ALTER section found in the ASRS file for {0}, Integration will take last entry as the ALTER period and remove the other entries while producing Reschedule message.
        /// </summary>
        public static string SPT002523 {
            get {
                return ResourceManager.GetString("SPT002523", resourceCulture);
            }
        }
        
        public static string SPT002525 {
            get {
                return ResourceManager.GetString("SPT002525", resourceCulture);
            }
        }
        
        public static string SPT002526 {
            get {
                return ResourceManager.GetString("SPT002526", resourceCulture);
            }
        }
        
        public static string SPT002527 {
            get {
                return ResourceManager.GetString("SPT002527", resourceCulture);
            }
        }
        
        public static string SPT002528 {
            get {
                return ResourceManager.GetString("SPT002528", resourceCulture);
            }
        }
        
        public static string SPT002529 {
            get {
                return ResourceManager.GetString("SPT002529", resourceCulture);
            }
        }
        
        public static string SPT002530 {
            get {
                return ResourceManager.GetString("SPT002530", resourceCulture);
            }
        }
        
        public static string SPT002531 {
            get {
                return ResourceManager.GetString("SPT002531", resourceCulture);
            }
        }
        
        public static string SPT002532 {
            get {
                return ResourceManager.GetString("SPT002532", resourceCulture);
            }
        }
        
        public static string SPT002533 {
            get {
                return ResourceManager.GetString("SPT002533", resourceCulture);
            }
        }
        
        public static string SPT002534 {
            get {
                return ResourceManager.GetString("SPT002534", resourceCulture);
            }
        }
        
        public static string SPT002535 {
            get {
                return ResourceManager.GetString("SPT002535", resourceCulture);
            }
        }
        
        public static string SPT002536 {
            get {
                return ResourceManager.GetString("SPT002536", resourceCulture);
            }
        }
        
        public static string SPT002537 {
            get {
                return ResourceManager.GetString("SPT002537", resourceCulture);
            }
        }
        
        public static string SPT002538 {
            get {
                return ResourceManager.GetString("SPT002538", resourceCulture);
            }
        }
        
        public static string SPT002539 {
            get {
                return ResourceManager.GetString("SPT002539", resourceCulture);
            }
        }
        
        public static string SPT002540 {
            get {
                return ResourceManager.GetString("SPT002540", resourceCulture);
            }
        }
        
        public static string SPT002541 {
            get {
                return ResourceManager.GetString("SPT002541", resourceCulture);
            }
        }
        
        public static string SPT002542 {
            get {
                return ResourceManager.GetString("SPT002542", resourceCulture);
            }
        }
        
        public static string SPT002543 {
            get {
                return ResourceManager.GetString("SPT002543", resourceCulture);
            }
        }
        
        public static string SPT002544 {
            get {
                return ResourceManager.GetString("SPT002544", resourceCulture);
            }
        }
        
        public static string SPT002545 {
            get {
                return ResourceManager.GetString("SPT002545", resourceCulture);
            }
        }
        
        public static string SPT002547 {
            get {
                return ResourceManager.GetString("SPT002547", resourceCulture);
            }
        }
        
        public static string SPT002548 {
            get {
                return ResourceManager.GetString("SPT002548", resourceCulture);
            }
        }
        
        public static string SPT002549 {
            get {
                return ResourceManager.GetString("SPT002549", resourceCulture);
            }
        }
        
        public static string SPT002550 {
            get {
                return ResourceManager.GetString("SPT002550", resourceCulture);
            }
        }
        
        public static string SPT002551 {
            get {
                return ResourceManager.GetString("SPT002551", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Alternative programming was aired but no tape submission or any Alteration data was found.
        /// </summary>
        public static string SPT002552 {
            get {
                return ResourceManager.GetString("SPT002552", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Declared fixed but alternative programming was aired, Station Programmer needs to be verified as Local.
        /// </summary>
        public static string SPT002553 {
            get {
                return ResourceManager.GetString("SPT002553", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Content doesn't seem to match the Station Programmer choice.
        /// </summary>
        public static string SPT002554 {
            get {
                return ResourceManager.GetString("SPT002554", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Start and End Local times and date have 30 minute boundaries which could not be matched [X] to [Y]
        /// </summary>
        public static string SPT002555 {
            get {
                return ResourceManager.GetString("SPT002555", resourceCulture);
            }
        }
        
        /// <summary>
        ///   No matching programming could be found (not even a near match) in the Program library for [X]
        /// </summary>
        public static string SPT002556 {
            get {
                return ResourceManager.GetString("SPT002556", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Start and End Local times seem to be out of range [X]
        /// </summary>
        public static string SPT002557 {
            get {
                return ResourceManager.GetString("SPT002557", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Item block not found for event
        /// </summary>
        public static string SPT002558 {
            get {
                return ResourceManager.GetString("SPT002558", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Library directory not found [X]
        /// </summary>
        public static string SPT002559 {
            get {
                return ResourceManager.GetString("SPT002559", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Start and End time signs do not match
        /// </summary>
        public static string SPT002560 {
            get {
                return ResourceManager.GetString("SPT002560", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Start time and End time matched to different library files, Duration and repeat counts will stand as per programming library.
        /// </summary>
        public static string SPT002561 {
            get {
                return ResourceManager.GetString("SPT002561", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Duration differs between Heading and Zone
        /// </summary>
        public static string SPT002562 {
            get {
                return ResourceManager.GetString("SPT002562", resourceCulture);
            }
        }
        
        public static string SPT002563 {
            get {
                return ResourceManager.GetString("SPT002563", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Duration seems to match an unplanned programming library entry while a planned programming library entry was expected.
        /// </summary>
        public static string SPT002564 {
            get {
                return ResourceManager.GetString("SPT002564", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Event receipt not found.
        /// </summary>
        public static string SPT002565 {
            get {
                return ResourceManager.GetString("SPT002565", resourceCulture);
            }
        }
        
        public static string SPT002567 {
            get {
                return ResourceManager.GetString("SPT002567", resourceCulture);
            }
        }
        
        public static string SPT002568 {
            get {
                return ResourceManager.GetString("SPT002568", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Test Station Programmer set to Local though event is outside its carriage obligation. Not intended. Please investigate.
        /// </summary>
        public static string SPT002569 {
            get {
                return ResourceManager.GetString("SPT002569", resourceCulture);
            }
        }
        
        /// <summary>
        ///   No content library files found for {0}
        /// </summary>
        public static string SPT002570 {
            get {
                return ResourceManager.GetString("SPT002570", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Duration mismatch between Heading and Zone
        /// </summary>
        public static string SPT002571 {
            get {
                return ResourceManager.GetString("SPT002571", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Multiple libraries selected.
        /// </summary>
        public static string SPT002572 {
            get {
                return ResourceManager.GetString("SPT002572", resourceCulture);
            }
        }
        
        public static string SPT002574 {
            get {
                return ResourceManager.GetString("SPT002574", resourceCulture);
            }
        }
    }
}
