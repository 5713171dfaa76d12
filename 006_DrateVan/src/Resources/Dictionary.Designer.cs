#pragma warning disable 1591

namespace Resources {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Web.Application.StronglyTypedResourceProxyBuilder", "11.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Dictionary {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Dictionary() {
        }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Resources.Dictionary", global::System.Reflection.Assembly.Load("App_GlobalResources"));
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        internal static string strAccessControl {
            get {
                return ResourceManager.GetString("strAccessControl", resourceCulture);
            }
        }
        internal static string strAccessToPageMenu {
            get {
                return ResourceManager.GetString("strAccessToPageMenu", resourceCulture);
            }
        }
        internal static string strActivateChat {
            get {
                return ResourceManager.GetString("strActivateChat", resourceCulture);
            }
        }
        internal static string strActivateConfig {
            get {
                return ResourceManager.GetString("strActivateConfig", resourceCulture);
            }
        }
        internal static string strActivateInterkassa {
            get {
                return ResourceManager.GetString("strActivateInterkassa", resourceCulture);
            }
        }
        internal static string strActivatePaymentOnDelivery {
            get {
                return ResourceManager.GetString("strActivatePaymentOnDelivery", resourceCulture);
            }
        }
        internal static string strActivateSpeedy {
            get {
                return ResourceManager.GetString("strActivateSpeedy", resourceCulture);
            }
        }
        internal static string strAdd {
            get {
                return ResourceManager.GetString("strAdd", resourceCulture);
            }
        }
        internal static string strAddAdmin {
            get {
                return ResourceManager.GetString("strAddAdmin", resourceCulture);
            }
        }
        internal static string straddButton {
            get {
                return ResourceManager.GetString("straddButton", resourceCulture);
            }
        }
        internal static string straddButtonBackground {
            get {
                return ResourceManager.GetString("straddButtonBackground", resourceCulture);
            }
        }
        internal static string straddButtonFont {
            get {
                return ResourceManager.GetString("straddButtonFont", resourceCulture);
            }
        }
        internal static string straddButtonImage {
            get {
                return ResourceManager.GetString("straddButtonImage", resourceCulture);
            }
        }
        internal static string strAddConfig {
            get {
                return ResourceManager.GetString("strAddConfig", resourceCulture);
            }
        }
        internal static string strAddFolder {
            get {
                return ResourceManager.GetString("strAddFolder", resourceCulture);
            }
        }
        internal static string strAddImage {
            get {
                return ResourceManager.GetString("strAddImage", resourceCulture);
            }
        }
        internal static string strAddImageToGallery {
            get {
                return ResourceManager.GetString("strAddImageToGallery", resourceCulture);
            }
        }
        internal static string strAdditionalLinks {
            get {
                return ResourceManager.GetString("strAdditionalLinks", resourceCulture);
            }
        }
        internal static string strAddMenuItem {
            get {
                return ResourceManager.GetString("strAddMenuItem", resourceCulture);
            }
        }
        internal static string strAddNewRotatorItem {
            get {
                return ResourceManager.GetString("strAddNewRotatorItem", resourceCulture);
            }
        }
        internal static string strAddNewRotatorItemFile {
            get {
                return ResourceManager.GetString("strAddNewRotatorItemFile", resourceCulture);
            }
        }
        internal static string strAddPage {
            get {
                return ResourceManager.GetString("strAddPage", resourceCulture);
            }
        }
        internal static string strAddTab {
            get {
                return ResourceManager.GetString("strAddTab", resourceCulture);
            }
        }
        internal static string strAdminGalleries {
            get {
                return ResourceManager.GetString("strAdminGalleries", resourceCulture);
            }
        }
        internal static string strAdminLicense {
            get {
                return ResourceManager.GetString("strAdminLicense", resourceCulture);
            }
        }
        internal static string strAdminMenu {
            get {
                return ResourceManager.GetString("strAdminMenu", resourceCulture);
            }
        }
        internal static string strAdminMenus {
            get {
                return ResourceManager.GetString("strAdminMenus", resourceCulture);
            }
        }
        internal static string strAdminQRCodes {
            get {
                return ResourceManager.GetString("strAdminQRCodes", resourceCulture);
            }
        }
        internal static string strAdminRegister {
            get {
                return ResourceManager.GetString("strAdminRegister", resourceCulture);
            }
        }
        internal static string strAdminReport {
            get {
                return ResourceManager.GetString("strAdminReport", resourceCulture);
            }
        }
        internal static string strAdminSettings {
            get {
                return ResourceManager.GetString("strAdminSettings", resourceCulture);
            }
        }
        internal static string strAdminUsers {
            get {
                return ResourceManager.GetString("strAdminUsers", resourceCulture);
            }
        }
        internal static string strAdminWebPages {
            get {
                return ResourceManager.GetString("strAdminWebPages", resourceCulture);
            }
        }
        internal static string strAdvertView {
            get {
                return ResourceManager.GetString("strAdvertView", resourceCulture);
            }
        }
        internal static string strAlertAccountAdminCreated {
            get {
                return ResourceManager.GetString("strAlertAccountAdminCreated", resourceCulture);
            }
        }
        internal static string strAlertAccountDuplicateEmail {
            get {
                return ResourceManager.GetString("strAlertAccountDuplicateEmail", resourceCulture);
            }
        }
        internal static string strAlertAccountDuplicateUserName {
            get {
                return ResourceManager.GetString("strAlertAccountDuplicateUserName", resourceCulture);
            }
        }
        internal static string strAlertAccountInvalidAnswer {
            get {
                return ResourceManager.GetString("strAlertAccountInvalidAnswer", resourceCulture);
            }
        }
        internal static string strAlertAccountInvalidEmail {
            get {
                return ResourceManager.GetString("strAlertAccountInvalidEmail", resourceCulture);
            }
        }
        internal static string strAlertAccountInvalidPassword {
            get {
                return ResourceManager.GetString("strAlertAccountInvalidPassword", resourceCulture);
            }
        }
        internal static string strAlertAccountInvalidQuestion {
            get {
                return ResourceManager.GetString("strAlertAccountInvalidQuestion", resourceCulture);
            }
        }
        internal static string strAlertAccountInvalidUserName {
            get {
                return ResourceManager.GetString("strAlertAccountInvalidUserName", resourceCulture);
            }
        }
        internal static string strAlertAccountInvalidUserNameOrPassword {
            get {
                return ResourceManager.GetString("strAlertAccountInvalidUserNameOrPassword", resourceCulture);
            }
        }
        internal static string strAlertAccountPasswordDoNotMatch {
            get {
                return ResourceManager.GetString("strAlertAccountPasswordDoNotMatch", resourceCulture);
            }
        }
        internal static string strAlertAccountPasswordRequirements {
            get {
                return ResourceManager.GetString("strAlertAccountPasswordRequirements", resourceCulture);
            }
        }
        internal static string strAlertAccountProviderError {
            get {
                return ResourceManager.GetString("strAlertAccountProviderError", resourceCulture);
            }
        }
        internal static string strAlertAccountRemoved {
            get {
                return ResourceManager.GetString("strAlertAccountRemoved", resourceCulture);
            }
        }
        internal static string strAlertAccountRemovedError {
            get {
                return ResourceManager.GetString("strAlertAccountRemovedError", resourceCulture);
            }
        }
        internal static string strAlertAccountSaved {
            get {
                return ResourceManager.GetString("strAlertAccountSaved", resourceCulture);
            }
        }
        internal static string strAlertAccountSavingError {
            get {
                return ResourceManager.GetString("strAlertAccountSavingError", resourceCulture);
            }
        }
        internal static string strAlertAccountUnknownError {
            get {
                return ResourceManager.GetString("strAlertAccountUnknownError", resourceCulture);
            }
        }
        internal static string strAlertAccountUserRejected {
            get {
                return ResourceManager.GetString("strAlertAccountUserRejected", resourceCulture);
            }
        }
        internal static string strAlertCalcDeliveryPriceError {
            get {
                return ResourceManager.GetString("strAlertCalcDeliveryPriceError", resourceCulture);
            }
        }
        internal static string strAlertConfirmOperation {
            get {
                return ResourceManager.GetString("strAlertConfirmOperation", resourceCulture);
            }
        }
        internal static string strAlertDatabaseTypeNotSupported {
            get {
                return ResourceManager.GetString("strAlertDatabaseTypeNotSupported", resourceCulture);
            }
        }
        internal static string strAlertDataStoredSuccessfully {
            get {
                return ResourceManager.GetString("strAlertDataStoredSuccessfully", resourceCulture);
            }
        }
        internal static string strAlertDataStoreError {
            get {
                return ResourceManager.GetString("strAlertDataStoreError", resourceCulture);
            }
        }
        internal static string strAlertDeleteError {
            get {
                return ResourceManager.GetString("strAlertDeleteError", resourceCulture);
            }
        }
        internal static string strAlertDeleteOrder {
            get {
                return ResourceManager.GetString("strAlertDeleteOrder", resourceCulture);
            }
        }
        internal static string strAlertDeleteSuccessful {
            get {
                return ResourceManager.GetString("strAlertDeleteSuccessful", resourceCulture);
            }
        }
        internal static string strAlertEditError {
            get {
                return ResourceManager.GetString("strAlertEditError", resourceCulture);
            }
        }
        internal static string strAlertEditSuccessful {
            get {
                return ResourceManager.GetString("strAlertEditSuccessful", resourceCulture);
            }
        }
        internal static string strAlertErrorDeletingThumbnail {
            get {
                return ResourceManager.GetString("strAlertErrorDeletingThumbnail", resourceCulture);
            }
        }
        internal static string strAlertErrorSendingRegEmail {
            get {
                return ResourceManager.GetString("strAlertErrorSendingRegEmail", resourceCulture);
            }
        }
        internal static string strAlertFileFormatNotValid {
            get {
                return ResourceManager.GetString("strAlertFileFormatNotValid", resourceCulture);
            }
        }
        internal static string strAlertHideMenuElementError {
            get {
                return ResourceManager.GetString("strAlertHideMenuElementError", resourceCulture);
            }
        }
        internal static string strAlertImportDataOldAppSuccessful {
            get {
                return ResourceManager.GetString("strAlertImportDataOldAppSuccessful", resourceCulture);
            }
        }
        internal static string strAlertImportGoodGroups {
            get {
                return ResourceManager.GetString("strAlertImportGoodGroups", resourceCulture);
            }
        }
        internal static string strAlertImportSettingsError {
            get {
                return ResourceManager.GetString("strAlertImportSettingsError", resourceCulture);
            }
        }
        internal static string strAlertImportUsersError {
            get {
                return ResourceManager.GetString("strAlertImportUsersError", resourceCulture);
            }
        }
        internal static string strAlertImportWebPagesError {
            get {
                return ResourceManager.GetString("strAlertImportWebPagesError", resourceCulture);
            }
        }
        internal static string strAlertInvalidAppConfig {
            get {
                return ResourceManager.GetString("strAlertInvalidAppConfig", resourceCulture);
            }
        }
        internal static string strAlertInvalidEmail {
            get {
                return ResourceManager.GetString("strAlertInvalidEmail", resourceCulture);
            }
        }
        internal static string strAlertKeywordsAreInvalid {
            get {
                return ResourceManager.GetString("strAlertKeywordsAreInvalid", resourceCulture);
            }
        }
        internal static string strAlertLicenceFailed {
            get {
                return ResourceManager.GetString("strAlertLicenceFailed", resourceCulture);
            }
        }
        internal static string strAlertLicenceSuccessful {
            get {
                return ResourceManager.GetString("strAlertLicenceSuccessful", resourceCulture);
            }
        }
        internal static string strAlertLotUnavailableQuantity {
            get {
                return ResourceManager.GetString("strAlertLotUnavailableQuantity", resourceCulture);
            }
        }
        internal static string strAlertMaxSubmitsPerDayExceeded {
            get {
                return ResourceManager.GetString("strAlertMaxSubmitsPerDayExceeded", resourceCulture);
            }
        }
        internal static string strAlertNewPage {
            get {
                return ResourceManager.GetString("strAlertNewPage", resourceCulture);
            }
        }
        internal static string strAlertNewPageError {
            get {
                return ResourceManager.GetString("strAlertNewPageError", resourceCulture);
            }
        }
        internal static string strAlertNoDbConnection {
            get {
                return ResourceManager.GetString("strAlertNoDbConnection", resourceCulture);
            }
        }
        internal static string strAlertNoLicences {
            get {
                return ResourceManager.GetString("strAlertNoLicences", resourceCulture);
            }
        }
        internal static string strAlertNoSelectedItemsGroup {
            get {
                return ResourceManager.GetString("strAlertNoSelectedItemsGroup", resourceCulture);
            }
        }
        internal static string strAlertNotificationEmailFailed {
            get {
                return ResourceManager.GetString("strAlertNotificationEmailFailed", resourceCulture);
            }
        }
        internal static string strAlertNoUploadFile {
            get {
                return ResourceManager.GetString("strAlertNoUploadFile", resourceCulture);
            }
        }
        internal static string strAlertNoUploadImageFile {
            get {
                return ResourceManager.GetString("strAlertNoUploadImageFile", resourceCulture);
            }
        }
        internal static string strAlertNumberOfImportedUsers {
            get {
                return ResourceManager.GetString("strAlertNumberOfImportedUsers", resourceCulture);
            }
        }
        internal static string strAlertPageToMenuItemReferenceError {
            get {
                return ResourceManager.GetString("strAlertPageToMenuItemReferenceError", resourceCulture);
            }
        }
        internal static string strAlertPasswordChanged {
            get {
                return ResourceManager.GetString("strAlertPasswordChanged", resourceCulture);
            }
        }
        internal static string strAlertPasswordChangedError {
            get {
                return ResourceManager.GetString("strAlertPasswordChangedError", resourceCulture);
            }
        }
        internal static string strAlertPasswordResetEmailIsInvalid {
            get {
                return ResourceManager.GetString("strAlertPasswordResetEmailIsInvalid", resourceCulture);
            }
        }
        internal static string strAlertPasswordResetFailed {
            get {
                return ResourceManager.GetString("strAlertPasswordResetFailed", resourceCulture);
            }
        }
        internal static string strAlertPasswordResetSuccessful {
            get {
                return ResourceManager.GetString("strAlertPasswordResetSuccessful", resourceCulture);
            }
        }
        internal static string strAlertPaymentOnDeliveryConfirmation {
            get {
                return ResourceManager.GetString("strAlertPaymentOnDeliveryConfirmation", resourceCulture);
            }
        }
        internal static string strAlertPaypalPaymentFailure {
            get {
                return ResourceManager.GetString("strAlertPaypalPaymentFailure", resourceCulture);
            }
        }
        internal static string strAlertPhotoDeleteError {
            get {
                return ResourceManager.GetString("strAlertPhotoDeleteError", resourceCulture);
            }
        }
        internal static string strAlertPhotoDoesNotExists {
            get {
                return ResourceManager.GetString("strAlertPhotoDoesNotExists", resourceCulture);
            }
        }
        internal static string strAlertPleaseProvideCorrectData {
            get {
                return ResourceManager.GetString("strAlertPleaseProvideCorrectData", resourceCulture);
            }
        }
        internal static string strAlertProductNotInStock {
            get {
                return ResourceManager.GetString("strAlertProductNotInStock", resourceCulture);
            }
        }
        internal static string strAlertRegistrationDataNotValid {
            get {
                return ResourceManager.GetString("strAlertRegistrationDataNotValid", resourceCulture);
            }
        }
        internal static string strAlertRegistrationSuccessful {
            get {
                return ResourceManager.GetString("strAlertRegistrationSuccessful", resourceCulture);
            }
        }
        internal static string strAlertSaveWarehouseProOrderError {
            get {
                return ResourceManager.GetString("strAlertSaveWarehouseProOrderError", resourceCulture);
            }
        }
        internal static string strAlertSEOLinkAllowedChars {
            get {
                return ResourceManager.GetString("strAlertSEOLinkAllowedChars", resourceCulture);
            }
        }
        internal static string strAlertSEOLinkIsInvalid {
            get {
                return ResourceManager.GetString("strAlertSEOLinkIsInvalid", resourceCulture);
            }
        }
        internal static string strAlertSessionExpired {
            get {
                return ResourceManager.GetString("strAlertSessionExpired", resourceCulture);
            }
        }
        internal static string strAlertSettingsError {
            get {
                return ResourceManager.GetString("strAlertSettingsError", resourceCulture);
            }
        }
        internal static string strAlertSettingsStoredSuccessfully {
            get {
                return ResourceManager.GetString("strAlertSettingsStoredSuccessfully", resourceCulture);
            }
        }
        internal static string strAlertShippingModuleNotImplemented {
            get {
                return ResourceManager.GetString("strAlertShippingModuleNotImplemented", resourceCulture);
            }
        }
        internal static string strAlertShippingPriceProcessingError {
            get {
                return ResourceManager.GetString("strAlertShippingPriceProcessingError", resourceCulture);
            }
        }
        internal static string strAlertSMTPTestError {
            get {
                return ResourceManager.GetString("strAlertSMTPTestError", resourceCulture);
            }
        }
        internal static string strAlertSMTPTestMessage {
            get {
                return ResourceManager.GetString("strAlertSMTPTestMessage", resourceCulture);
            }
        }
        internal static string strAlertSpeedyCommunicationFailure {
            get {
                return ResourceManager.GetString("strAlertSpeedyCommunicationFailure", resourceCulture);
            }
        }
        internal static string strAlertStartDeliveryProcessError {
            get {
                return ResourceManager.GetString("strAlertStartDeliveryProcessError", resourceCulture);
            }
        }
        internal static string strAlertSubmitsLimitExceeded {
            get {
                return ResourceManager.GetString("strAlertSubmitsLimitExceeded", resourceCulture);
            }
        }
        internal static string strAlertUploadFileAlreadyExists {
            get {
                return ResourceManager.GetString("strAlertUploadFileAlreadyExists", resourceCulture);
            }
        }
        internal static string strAlertUploadFileFormatNotAllowed {
            get {
                return ResourceManager.GetString("strAlertUploadFileFormatNotAllowed", resourceCulture);
            }
        }
        internal static string strAlertUploadFileSizeNotAllowed {
            get {
                return ResourceManager.GetString("strAlertUploadFileSizeNotAllowed", resourceCulture);
            }
        }
        internal static string strAlertValidationNumericValueRequired {
            get {
                return ResourceManager.GetString("strAlertValidationNumericValueRequired", resourceCulture);
            }
        }
        internal static string strAlertZeroTotal {
            get {
                return ResourceManager.GetString("strAlertZeroTotal", resourceCulture);
            }
        }
        internal static string strAll {
            get {
                return ResourceManager.GetString("strAll", resourceCulture);
            }
        }
        internal static string strAppartamentNo {
            get {
                return ResourceManager.GetString("strAppartamentNo", resourceCulture);
            }
        }
        internal static string strApply {
            get {
                return ResourceManager.GetString("strApply", resourceCulture);
            }
        }
        internal static string strAtleastOneObjectShouldStay {
            get {
                return ResourceManager.GetString("strAtleastOneObjectShouldStay", resourceCulture);
            }
        }
        internal static string strBack {
            get {
                return ResourceManager.GetString("strBack", resourceCulture);
            }
        }
        internal static string strbackButtonBackground {
            get {
                return ResourceManager.GetString("strbackButtonBackground", resourceCulture);
            }
        }
        internal static string strBackDocuments {
            get {
                return ResourceManager.GetString("strBackDocuments", resourceCulture);
            }
        }
        internal static string strbackgroundColor {
            get {
                return ResourceManager.GetString("strbackgroundColor", resourceCulture);
            }
        }
        internal static string strbackgroundImage {
            get {
                return ResourceManager.GetString("strbackgroundImage", resourceCulture);
            }
        }
        internal static string strBackReceipt {
            get {
                return ResourceManager.GetString("strBackReceipt", resourceCulture);
            }
        }
        internal static string strBeginning {
            get {
                return ResourceManager.GetString("strBeginning", resourceCulture);
            }
        }
        internal static string strBlockNumber {
            get {
                return ResourceManager.GetString("strBlockNumber", resourceCulture);
            }
        }
        internal static string strBlur {
            get {
                return ResourceManager.GetString("strBlur", resourceCulture);
            }
        }
        internal static string strbodyBackground {
            get {
                return ResourceManager.GetString("strbodyBackground", resourceCulture);
            }
        }
        internal static string strbodyColor {
            get {
                return ResourceManager.GetString("strbodyColor", resourceCulture);
            }
        }
        internal static string strbodyFont {
            get {
                return ResourceManager.GetString("strbodyFont", resourceCulture);
            }
        }
        internal static string strborder {
            get {
                return ResourceManager.GetString("strborder", resourceCulture);
            }
        }
        internal static string strBorderColor {
            get {
                return ResourceManager.GetString("strBorderColor", resourceCulture);
            }
        }
        internal static string strborderRadius {
            get {
                return ResourceManager.GetString("strborderRadius", resourceCulture);
            }
        }
        internal static string strBorderStyle {
            get {
                return ResourceManager.GetString("strBorderStyle", resourceCulture);
            }
        }
        internal static string strBorderWidth {
            get {
                return ResourceManager.GetString("strBorderWidth", resourceCulture);
            }
        }
        internal static string strbottomImage {
            get {
                return ResourceManager.GetString("strbottomImage", resourceCulture);
            }
        }
        internal static string strboxShadow {
            get {
                return ResourceManager.GetString("strboxShadow", resourceCulture);
            }
        }
        internal static string strboxSize {
            get {
                return ResourceManager.GetString("strboxSize", resourceCulture);
            }
        }
        internal static string strBroughtToOffice {
            get {
                return ResourceManager.GetString("strBroughtToOffice", resourceCulture);
            }
        }
        internal static string strBtnUploadAppConfig {
            get {
                return ResourceManager.GetString("strBtnUploadAppConfig", resourceCulture);
            }
        }
        internal static string strbulletsIcon {
            get {
                return ResourceManager.GetString("strbulletsIcon", resourceCulture);
            }
        }
        internal static string strBulstat {
            get {
                return ResourceManager.GetString("strBulstat", resourceCulture);
            }
        }
        internal static string strbuttonBackground {
            get {
                return ResourceManager.GetString("strbuttonBackground", resourceCulture);
            }
        }
        internal static string strbuttonsBackground {
            get {
                return ResourceManager.GetString("strbuttonsBackground", resourceCulture);
            }
        }
        internal static string strbuttonsFont {
            get {
                return ResourceManager.GetString("strbuttonsFont", resourceCulture);
            }
        }
        internal static string strBuyerName {
            get {
                return ResourceManager.GetString("strBuyerName", resourceCulture);
            }
        }
        internal static string strbuyFont {
            get {
                return ResourceManager.GetString("strbuyFont", resourceCulture);
            }
        }
        internal static string strCalcDeliveryPrice {
            get {
                return ResourceManager.GetString("strCalcDeliveryPrice", resourceCulture);
            }
        }
        internal static string strCancel {
            get {
                return ResourceManager.GetString("strCancel", resourceCulture);
            }
        }
        internal static string strCartContent {
            get {
                return ResourceManager.GetString("strCartContent", resourceCulture);
            }
        }
        internal static string strCatalog {
            get {
                return ResourceManager.GetString("strCatalog", resourceCulture);
            }
        }
        internal static string strChangeGroup {
            get {
                return ResourceManager.GetString("strChangeGroup", resourceCulture);
            }
        }
        internal static string strChangeItem {
            get {
                return ResourceManager.GetString("strChangeItem", resourceCulture);
            }
        }
        internal static string strChangePassword {
            get {
                return ResourceManager.GetString("strChangePassword", resourceCulture);
            }
        }
        internal static string strChangeVersion {
            get {
                return ResourceManager.GetString("strChangeVersion", resourceCulture);
            }
        }
        internal static string strChatGreeting {
            get {
                return ResourceManager.GetString("strChatGreeting", resourceCulture);
            }
        }
        internal static string strChatRoom {
            get {
                return ResourceManager.GetString("strChatRoom", resourceCulture);
            }
        }
        internal static string strChatWithSelfWarning {
            get {
                return ResourceManager.GetString("strChatWithSelfWarning", resourceCulture);
            }
        }
        internal static string strCheckout {
            get {
                return ResourceManager.GetString("strCheckout", resourceCulture);
            }
        }
        internal static string strCheckoutPageView {
            get {
                return ResourceManager.GetString("strCheckoutPageView", resourceCulture);
            }
        }
        internal static string strCity {
            get {
                return ResourceManager.GetString("strCity", resourceCulture);
            }
        }
        internal static string strClients {
            get {
                return ResourceManager.GetString("strClients", resourceCulture);
            }
        }
        internal static string strClose {
            get {
                return ResourceManager.GetString("strClose", resourceCulture);
            }
        }
        internal static string strCloseGalleryPanel {
            get {
                return ResourceManager.GetString("strCloseGalleryPanel", resourceCulture);
            }
        }
        internal static string strCode {
            get {
                return ResourceManager.GetString("strCode", resourceCulture);
            }
        }
        internal static string strColor {
            get {
                return ResourceManager.GetString("strColor", resourceCulture);
            }
        }
        internal static string strColorPicker {
            get {
                return ResourceManager.GetString("strColorPicker", resourceCulture);
            }
        }
        internal static string strCommonSettings {
            get {
                return ResourceManager.GetString("strCommonSettings", resourceCulture);
            }
        }
        internal static string strCompany {
            get {
                return ResourceManager.GetString("strCompany", resourceCulture);
            }
        }
        internal static string strConfigAlreadyExists {
            get {
                return ResourceManager.GetString("strConfigAlreadyExists", resourceCulture);
            }
        }
        internal static string strConfigCreateSuccessfull {
            get {
                return ResourceManager.GetString("strConfigCreateSuccessfull", resourceCulture);
            }
        }
        internal static string strConfigDialog {
            get {
                return ResourceManager.GetString("strConfigDialog", resourceCulture);
            }
        }
        internal static string strConfigName {
            get {
                return ResourceManager.GetString("strConfigName", resourceCulture);
            }
        }
        internal static string strConfigSettings {
            get {
                return ResourceManager.GetString("strConfigSettings", resourceCulture);
            }
        }
        internal static string strConfigurationPageText {
            get {
                return ResourceManager.GetString("strConfigurationPageText", resourceCulture);
            }
        }
        internal static string strConfigurationPageTitle {
            get {
                return ResourceManager.GetString("strConfigurationPageTitle", resourceCulture);
            }
        }
        internal static string strConfigurations {
            get {
                return ResourceManager.GetString("strConfigurations", resourceCulture);
            }
        }
        internal static string strConfigurationSettingsUnavailable {
            get {
                return ResourceManager.GetString("strConfigurationSettingsUnavailable", resourceCulture);
            }
        }
        internal static string strConfigVersion {
            get {
                return ResourceManager.GetString("strConfigVersion", resourceCulture);
            }
        }
        internal static string strconfirmBackground {
            get {
                return ResourceManager.GetString("strconfirmBackground", resourceCulture);
            }
        }
        internal static string strconfirmFont {
            get {
                return ResourceManager.GetString("strconfirmFont", resourceCulture);
            }
        }
        internal static string strConfirmPassword {
            get {
                return ResourceManager.GetString("strConfirmPassword", resourceCulture);
            }
        }
        internal static string strContainerDialogTitle {
            get {
                return ResourceManager.GetString("strContainerDialogTitle", resourceCulture);
            }
        }
        internal static string strContainerSettings {
            get {
                return ResourceManager.GetString("strContainerSettings", resourceCulture);
            }
        }
        internal static string strContents {
            get {
                return ResourceManager.GetString("strContents", resourceCulture);
            }
        }
        internal static string strCopy {
            get {
                return ResourceManager.GetString("strCopy", resourceCulture);
            }
        }
        internal static string strCopyConfig {
            get {
                return ResourceManager.GetString("strCopyConfig", resourceCulture);
            }
        }
        internal static string strCopyPage {
            get {
                return ResourceManager.GetString("strCopyPage", resourceCulture);
            }
        }
        internal static string strCorrectNameInput {
            get {
                return ResourceManager.GetString("strCorrectNameInput", resourceCulture);
            }
        }
        internal static string strCountry {
            get {
                return ResourceManager.GetString("strCountry", resourceCulture);
            }
        }
        internal static string strCourier {
            get {
                return ResourceManager.GetString("strCourier", resourceCulture);
            }
        }
        internal static string strCourierData {
            get {
                return ResourceManager.GetString("strCourierData", resourceCulture);
            }
        }
        internal static string strCourierSettings {
            get {
                return ResourceManager.GetString("strCourierSettings", resourceCulture);
            }
        }
        internal static string strCreate {
            get {
                return ResourceManager.GetString("strCreate", resourceCulture);
            }
        }
        internal static string strCreateBol {
            get {
                return ResourceManager.GetString("strCreateBol", resourceCulture);
            }
        }
        internal static string strCreateDate {
            get {
                return ResourceManager.GetString("strCreateDate", resourceCulture);
            }
        }
        internal static string strCredentials {
            get {
                return ResourceManager.GetString("strCredentials", resourceCulture);
            }
        }
        internal static string strCurrency {
            get {
                return ResourceManager.GetString("strCurrency", resourceCulture);
            }
        }
        internal static string strCurrencyView {
            get {
                return ResourceManager.GetString("strCurrencyView", resourceCulture);
            }
        }
        internal static string strCustomerLastName {
            get {
                return ResourceManager.GetString("strCustomerLastName", resourceCulture);
            }
        }
        internal static string strCustomerSurName {
            get {
                return ResourceManager.GetString("strCustomerSurName", resourceCulture);
            }
        }
        internal static string strCustommerType {
            get {
                return ResourceManager.GetString("strCustommerType", resourceCulture);
            }
        }
        internal static string strDatabase {
            get {
                return ResourceManager.GetString("strDatabase", resourceCulture);
            }
        }
        internal static string strDatabaseServer {
            get {
                return ResourceManager.GetString("strDatabaseServer", resourceCulture);
            }
        }
        internal static string strdateAndStatusBgColor {
            get {
                return ResourceManager.GetString("strdateAndStatusBgColor", resourceCulture);
            }
        }
        internal static string strDateTime {
            get {
                return ResourceManager.GetString("strDateTime", resourceCulture);
            }
        }
        internal static string strDdpNote {
            get {
                return ResourceManager.GetString("strDdpNote", resourceCulture);
            }
        }
        internal static string strDdpPrice {
            get {
                return ResourceManager.GetString("strDdpPrice", resourceCulture);
            }
        }
        internal static string strDefaultDeliveryPrice {
            get {
                return ResourceManager.GetString("strDefaultDeliveryPrice", resourceCulture);
            }
        }
        internal static string strDefaultGoodsGroup {
            get {
                return ResourceManager.GetString("strDefaultGoodsGroup", resourceCulture);
            }
        }
        internal static string strDefaultObject {
            get {
                return ResourceManager.GetString("strDefaultObject", resourceCulture);
            }
        }
        internal static string strDefaultOperator {
            get {
                return ResourceManager.GetString("strDefaultOperator", resourceCulture);
            }
        }
        internal static string strDefaultPage {
            get {
                return ResourceManager.GetString("strDefaultPage", resourceCulture);
            }
        }
        internal static string strdefaultProductImage {
            get {
                return ResourceManager.GetString("strdefaultProductImage", resourceCulture);
            }
        }
        internal static string strDelete {
            get {
                return ResourceManager.GetString("strDelete", resourceCulture);
            }
        }
        internal static string strDeleteConfig {
            get {
                return ResourceManager.GetString("strDeleteConfig", resourceCulture);
            }
        }
        internal static string strDeleteConfigurationConfirm {
            get {
                return ResourceManager.GetString("strDeleteConfigurationConfirm", resourceCulture);
            }
        }
        internal static string strDeleteFolder {
            get {
                return ResourceManager.GetString("strDeleteFolder", resourceCulture);
            }
        }
        internal static string strDeleteFolderWarning {
            get {
                return ResourceManager.GetString("strDeleteFolderWarning", resourceCulture);
            }
        }
        internal static string strDeleteGalleryImage {
            get {
                return ResourceManager.GetString("strDeleteGalleryImage", resourceCulture);
            }
        }
        internal static string strDeleteLicenses {
            get {
                return ResourceManager.GetString("strDeleteLicenses", resourceCulture);
            }
        }
        internal static string strDeletePage {
            get {
                return ResourceManager.GetString("strDeletePage", resourceCulture);
            }
        }
        internal static string strDeletePageConfirm {
            get {
                return ResourceManager.GetString("strDeletePageConfirm", resourceCulture);
            }
        }
        internal static string strDelImageAndThumbnail {
            get {
                return ResourceManager.GetString("strDelImageAndThumbnail", resourceCulture);
            }
        }
        internal static string strDelivery {
            get {
                return ResourceManager.GetString("strDelivery", resourceCulture);
            }
        }
        internal static string strDeliveryMethod {
            get {
                return ResourceManager.GetString("strDeliveryMethod", resourceCulture);
            }
        }
        internal static string strDeliveryPoint {
            get {
                return ResourceManager.GetString("strDeliveryPoint", resourceCulture);
            }
        }
        internal static string strDeliveryPoints {
            get {
                return ResourceManager.GetString("strDeliveryPoints", resourceCulture);
            }
        }
        internal static string strDeliveryPrice {
            get {
                return ResourceManager.GetString("strDeliveryPrice", resourceCulture);
            }
        }
        internal static string strDenied {
            get {
                return ResourceManager.GetString("strDenied", resourceCulture);
            }
        }
        internal static string strDepth {
            get {
                return ResourceManager.GetString("strDepth", resourceCulture);
            }
        }
        internal static string strDescription {
            get {
                return ResourceManager.GetString("strDescription", resourceCulture);
            }
        }
        internal static string strdescriptionFont {
            get {
                return ResourceManager.GetString("strdescriptionFont", resourceCulture);
            }
        }
        internal static string strDialogSettings {
            get {
                return ResourceManager.GetString("strDialogSettings", resourceCulture);
            }
        }
        internal static string strDiscount {
            get {
                return ResourceManager.GetString("strDiscount", resourceCulture);
            }
        }
        internal static string strDomain {
            get {
                return ResourceManager.GetString("strDomain", resourceCulture);
            }
        }
        internal static string strEdit {
            get {
                return ResourceManager.GetString("strEdit", resourceCulture);
            }
        }
        internal static string strEditMenuItem {
            get {
                return ResourceManager.GetString("strEditMenuItem", resourceCulture);
            }
        }
        internal static string strEditOrder {
            get {
                return ResourceManager.GetString("strEditOrder", resourceCulture);
            }
        }
        internal static string strEditPage {
            get {
                return ResourceManager.GetString("strEditPage", resourceCulture);
            }
        }
        internal static string strEditSelectedLink {
            get {
                return ResourceManager.GetString("strEditSelectedLink", resourceCulture);
            }
        }
        internal static string strelemBodyColor {
            get {
                return ResourceManager.GetString("strelemBodyColor", resourceCulture);
            }
        }
        internal static string strelemBodyImage {
            get {
                return ResourceManager.GetString("strelemBodyImage", resourceCulture);
            }
        }
        internal static string strelemBoxShadow {
            get {
                return ResourceManager.GetString("strelemBoxShadow", resourceCulture);
            }
        }
        internal static string strelementHoverBackground {
            get {
                return ResourceManager.GetString("strelementHoverBackground", resourceCulture);
            }
        }
        internal static string strelementHoverFont {
            get {
                return ResourceManager.GetString("strelementHoverFont", resourceCulture);
            }
        }
        internal static string strelementsInRow {
            get {
                return ResourceManager.GetString("strelementsInRow", resourceCulture);
            }
        }
        internal static string strelementsWidth {
            get {
                return ResourceManager.GetString("strelementsWidth", resourceCulture);
            }
        }
        internal static string strEmail {
            get {
                return ResourceManager.GetString("strEmail", resourceCulture);
            }
        }
        internal static string strEnd {
            get {
                return ResourceManager.GetString("strEnd", resourceCulture);
            }
        }
        internal static string strEntranceNo {
            get {
                return ResourceManager.GetString("strEntranceNo", resourceCulture);
            }
        }
        internal static string strEpayDataFormat {
            get {
                return ResourceManager.GetString("strEpayDataFormat", resourceCulture);
            }
        }
        internal static string strEpayKIN {
            get {
                return ResourceManager.GetString("strEpayKIN", resourceCulture);
            }
        }
        internal static string strEpayNotifyUrl {
            get {
                return ResourceManager.GetString("strEpayNotifyUrl", resourceCulture);
            }
        }
        internal static string strEpayPaymentType {
            get {
                return ResourceManager.GetString("strEpayPaymentType", resourceCulture);
            }
        }
        internal static string strEpaySecretKey {
            get {
                return ResourceManager.GetString("strEpaySecretKey", resourceCulture);
            }
        }
        internal static string strevenBackground {
            get {
                return ResourceManager.GetString("strevenBackground", resourceCulture);
            }
        }
        internal static string strExpandChat {
            get {
                return ResourceManager.GetString("strExpandChat", resourceCulture);
            }
        }
        internal static string strExpandChatOnStart {
            get {
                return ResourceManager.GetString("strExpandChatOnStart", resourceCulture);
            }
        }
        internal static string strExpired {
            get {
                return ResourceManager.GetString("strExpired", resourceCulture);
            }
        }
        internal static string strFetchItems {
            get {
                return ResourceManager.GetString("strFetchItems", resourceCulture);
            }
        }
        internal static string strFileMissingInZipError {
            get {
                return ResourceManager.GetString("strFileMissingInZipError", resourceCulture);
            }
        }
        internal static string strfilter {
            get {
                return ResourceManager.GetString("strfilter", resourceCulture);
            }
        }
        internal static string strfilterAndNavigationFont {
            get {
                return ResourceManager.GetString("strfilterAndNavigationFont", resourceCulture);
            }
        }
        internal static string strFirstUser {
            get {
                return ResourceManager.GetString("strFirstUser", resourceCulture);
            }
        }
        internal static string strFolderAlreadyExists {
            get {
                return ResourceManager.GetString("strFolderAlreadyExists", resourceCulture);
            }
        }
        internal static string strFolderName {
            get {
                return ResourceManager.GetString("strFolderName", resourceCulture);
            }
        }
        internal static string strfont {
            get {
                return ResourceManager.GetString("strfont", resourceCulture);
            }
        }
        internal static string strFontFamily {
            get {
                return ResourceManager.GetString("strFontFamily", resourceCulture);
            }
        }
        internal static string strFontWeight {
            get {
                return ResourceManager.GetString("strFontWeight", resourceCulture);
            }
        }
        internal static string strforecastDays {
            get {
                return ResourceManager.GetString("strforecastDays", resourceCulture);
            }
        }
        internal static string strforecastLang {
            get {
                return ResourceManager.GetString("strforecastLang", resourceCulture);
            }
        }
        internal static string strforecastLocation {
            get {
                return ResourceManager.GetString("strforecastLocation", resourceCulture);
            }
        }
        internal static string strFormat {
            get {
                return ResourceManager.GetString("strFormat", resourceCulture);
            }
        }
        internal static string strFrom {
            get {
                return ResourceManager.GetString("strFrom", resourceCulture);
            }
        }
        internal static string strFromGroupsList {
            get {
                return ResourceManager.GetString("strFromGroupsList", resourceCulture);
            }
        }
        internal static string strGAInfo {
            get {
                return ResourceManager.GetString("strGAInfo", resourceCulture);
            }
        }
        internal static string strGallery {
            get {
                return ResourceManager.GetString("strGallery", resourceCulture);
            }
        }
        internal static string strGalleryUseInfo {
            get {
                return ResourceManager.GetString("strGalleryUseInfo", resourceCulture);
            }
        }
        internal static string strgoodUnavailableFont {
            get {
                return ResourceManager.GetString("strgoodUnavailableFont", resourceCulture);
            }
        }
        internal static string strgoodUnavailableImage {
            get {
                return ResourceManager.GetString("strgoodUnavailableImage", resourceCulture);
            }
        }
        internal static string strGoogleMapsView {
            get {
                return ResourceManager.GetString("strGoogleMapsView", resourceCulture);
            }
        }
        internal static string strGreetingsLine {
            get {
                return ResourceManager.GetString("strGreetingsLine", resourceCulture);
            }
        }
        internal static string strGridX {
            get {
                return ResourceManager.GetString("strGridX", resourceCulture);
            }
        }
        internal static string strGridY {
            get {
                return ResourceManager.GetString("strGridY", resourceCulture);
            }
        }
        internal static string strGroup {
            get {
                return ResourceManager.GetString("strGroup", resourceCulture);
            }
        }
        internal static string strgroupsFont {
            get {
                return ResourceManager.GetString("strgroupsFont", resourceCulture);
            }
        }
        internal static string strGroupsList {
            get {
                return ResourceManager.GetString("strGroupsList", resourceCulture);
            }
        }
        internal static string strheadercartPriceFont {
            get {
                return ResourceManager.GetString("strheadercartPriceFont", resourceCulture);
            }
        }
        internal static string strHeaderCartView {
            get {
                return ResourceManager.GetString("strHeaderCartView", resourceCulture);
            }
        }
        internal static string strheadersBackground {
            get {
                return ResourceManager.GetString("strheadersBackground", resourceCulture);
            }
        }
        internal static string strheadersFont {
            get {
                return ResourceManager.GetString("strheadersFont", resourceCulture);
            }
        }
        internal static string strheadingBackground {
            get {
                return ResourceManager.GetString("strheadingBackground", resourceCulture);
            }
        }
        internal static string strheadingBackgroundImage {
            get {
                return ResourceManager.GetString("strheadingBackgroundImage", resourceCulture);
            }
        }
        internal static string strheadingBGColor {
            get {
                return ResourceManager.GetString("strheadingBGColor", resourceCulture);
            }
        }
        internal static string strheadingFont {
            get {
                return ResourceManager.GetString("strheadingFont", resourceCulture);
            }
        }
        internal static string strheight {
            get {
                return ResourceManager.GetString("strheight", resourceCulture);
            }
        }
        internal static string strHelpText {
            get {
                return ResourceManager.GetString("strHelpText", resourceCulture);
            }
        }
        internal static string strHide {
            get {
                return ResourceManager.GetString("strHide", resourceCulture);
            }
        }
        internal static string strHideMenuItems {
            get {
                return ResourceManager.GetString("strHideMenuItems", resourceCulture);
            }
        }
        internal static string strhideZeroPricedProducts {
            get {
                return ResourceManager.GetString("strhideZeroPricedProducts", resourceCulture);
            }
        }
        internal static string strHshadow {
            get {
                return ResourceManager.GetString("strHshadow", resourceCulture);
            }
        }
        internal static string strImage {
            get {
                return ResourceManager.GetString("strImage", resourceCulture);
            }
        }
        internal static string strImagesCount {
            get {
                return ResourceManager.GetString("strImagesCount", resourceCulture);
            }
        }
        internal static string strImageView {
            get {
                return ResourceManager.GetString("strImageView", resourceCulture);
            }
        }
        internal static string strImportOldAppVerData {
            get {
                return ResourceManager.GetString("strImportOldAppVerData", resourceCulture);
            }
        }
        internal static string strIncludeShippingPriceInTotal {
            get {
                return ResourceManager.GetString("strIncludeShippingPriceInTotal", resourceCulture);
            }
        }
        internal static string strIncompatibleBrowser {
            get {
                return ResourceManager.GetString("strIncompatibleBrowser", resourceCulture);
            }
        }
        internal static string strIncorrectData {
            get {
                return ResourceManager.GetString("strIncorrectData", resourceCulture);
            }
        }
        internal static string strIncorrectValue {
            get {
                return ResourceManager.GetString("strIncorrectValue", resourceCulture);
            }
        }
        internal static string strinfoBackground {
            get {
                return ResourceManager.GetString("strinfoBackground", resourceCulture);
            }
        }
        internal static string strinfoFont {
            get {
                return ResourceManager.GetString("strinfoFont", resourceCulture);
            }
        }
        internal static string strInNewWindow {
            get {
                return ResourceManager.GetString("strInNewWindow", resourceCulture);
            }
        }
        internal static string strInsertContainer {
            get {
                return ResourceManager.GetString("strInsertContainer", resourceCulture);
            }
        }
        internal static string strInsertCustomContent {
            get {
                return ResourceManager.GetString("strInsertCustomContent", resourceCulture);
            }
        }
        internal static string strIntegersOnly {
            get {
                return ResourceManager.GetString("strIntegersOnly", resourceCulture);
            }
        }
        internal static string strInterkassa {
            get {
                return ResourceManager.GetString("strInterkassa", resourceCulture);
            }
        }
        internal static string strInterkassaErrorUrl {
            get {
                return ResourceManager.GetString("strInterkassaErrorUrl", resourceCulture);
            }
        }
        internal static string strInterkassaSuccessUrl {
            get {
                return ResourceManager.GetString("strInterkassaSuccessUrl", resourceCulture);
            }
        }
        internal static string strInvoiceData {
            get {
                return ResourceManager.GetString("strInvoiceData", resourceCulture);
            }
        }
        internal static string strInvoiceProformNo {
            get {
                return ResourceManager.GetString("strInvoiceProformNo", resourceCulture);
            }
        }
        internal static string strInvoiceRequired {
            get {
                return ResourceManager.GetString("strInvoiceRequired", resourceCulture);
            }
        }
        internal static string strIsDeliverable {
            get {
                return ResourceManager.GetString("strIsDeliverable", resourceCulture);
            }
        }
        internal static string strIsFragile {
            get {
                return ResourceManager.GetString("strIsFragile", resourceCulture);
            }
        }
        internal static string stritemId {
            get {
                return ResourceManager.GetString("stritemId", resourceCulture);
            }
        }
        internal static string strItemOption1 {
            get {
                return ResourceManager.GetString("strItemOption1", resourceCulture);
            }
        }
        internal static string strItemOption2 {
            get {
                return ResourceManager.GetString("strItemOption2", resourceCulture);
            }
        }
        internal static string stritemsGroupId {
            get {
                return ResourceManager.GetString("stritemsGroupId", resourceCulture);
            }
        }
        internal static string strKeywords {
            get {
                return ResourceManager.GetString("strKeywords", resourceCulture);
            }
        }
        internal static string strLatitude {
            get {
                return ResourceManager.GetString("strLatitude", resourceCulture);
            }
        }
        internal static string strLayoutManager {
            get {
                return ResourceManager.GetString("strLayoutManager", resourceCulture);
            }
        }
        internal static string strLayoutMessage {
            get {
                return ResourceManager.GetString("strLayoutMessage", resourceCulture);
            }
        }
        internal static string strLblActivateEpay {
            get {
                return ResourceManager.GetString("strLblActivateEpay", resourceCulture);
            }
        }
        internal static string strLblActivatePaypal {
            get {
                return ResourceManager.GetString("strLblActivatePaypal", resourceCulture);
            }
        }
        internal static string strLblActiveGallery {
            get {
                return ResourceManager.GetString("strLblActiveGallery", resourceCulture);
            }
        }
        internal static string strLblAddress {
            get {
                return ResourceManager.GetString("strLblAddress", resourceCulture);
            }
        }
        internal static string strLblBarcode {
            get {
                return ResourceManager.GetString("strLblBarcode", resourceCulture);
            }
        }
        internal static string strLblDefaultPartner {
            get {
                return ResourceManager.GetString("strLblDefaultPartner", resourceCulture);
            }
        }
        internal static string strLblDeliveryAddress {
            get {
                return ResourceManager.GetString("strLblDeliveryAddress", resourceCulture);
            }
        }
        internal static string strLblEpayCanceledPaymentUrl {
            get {
                return ResourceManager.GetString("strLblEpayCanceledPaymentUrl", resourceCulture);
            }
        }
        internal static string strLblEpaySuccessfulPaymentUrl {
            get {
                return ResourceManager.GetString("strLblEpaySuccessfulPaymentUrl", resourceCulture);
            }
        }
        internal static string strLblLinkToItemsGroup {
            get {
                return ResourceManager.GetString("strLblLinkToItemsGroup", resourceCulture);
            }
        }
        internal static string strLblMerchantAddress {
            get {
                return ResourceManager.GetString("strLblMerchantAddress", resourceCulture);
            }
        }
        internal static string strLicenceManual {
            get {
                return ResourceManager.GetString("strLicenceManual", resourceCulture);
            }
        }
        internal static string strLicenseCode {
            get {
                return ResourceManager.GetString("strLicenseCode", resourceCulture);
            }
        }
        internal static string strLicenses {
            get {
                return ResourceManager.GetString("strLicenses", resourceCulture);
            }
        }
        internal static string strLicenseUrl {
            get {
                return ResourceManager.GetString("strLicenseUrl", resourceCulture);
            }
        }
        internal static string strLink {
            get {
                return ResourceManager.GetString("strLink", resourceCulture);
            }
        }
        internal static string strlinkHoverColor {
            get {
                return ResourceManager.GetString("strlinkHoverColor", resourceCulture);
            }
        }
        internal static string strlinksFont {
            get {
                return ResourceManager.GetString("strlinksFont", resourceCulture);
            }
        }
        internal static string strLinkToItemsGroup {
            get {
                return ResourceManager.GetString("strLinkToItemsGroup", resourceCulture);
            }
        }
        internal static string strLoadFromFile {
            get {
                return ResourceManager.GetString("strLoadFromFile", resourceCulture);
            }
        }
        internal static string strLoading {
            get {
                return ResourceManager.GetString("strLoading", resourceCulture);
            }
        }
        internal static string strlocationLabel {
            get {
                return ResourceManager.GetString("strlocationLabel", resourceCulture);
            }
        }
        internal static string strLockContainer {
            get {
                return ResourceManager.GetString("strLockContainer", resourceCulture);
            }
        }
        internal static string strLogin {
            get {
                return ResourceManager.GetString("strLogin", resourceCulture);
            }
        }
        internal static string strLoginFormView {
            get {
                return ResourceManager.GetString("strLoginFormView", resourceCulture);
            }
        }
        internal static string strLogo {
            get {
                return ResourceManager.GetString("strLogo", resourceCulture);
            }
        }
        internal static string strLogout {
            get {
                return ResourceManager.GetString("strLogout", resourceCulture);
            }
        }
        internal static string strLongitude {
            get {
                return ResourceManager.GetString("strLongitude", resourceCulture);
            }
        }
        internal static string strMainContentFooterView {
            get {
                return ResourceManager.GetString("strMainContentFooterView", resourceCulture);
            }
        }
        internal static string strmapsLocation {
            get {
                return ResourceManager.GetString("strmapsLocation", resourceCulture);
            }
        }
        internal static string strmapType {
            get {
                return ResourceManager.GetString("strmapType", resourceCulture);
            }
        }
        internal static string strmargin {
            get {
                return ResourceManager.GetString("strmargin", resourceCulture);
            }
        }
        internal static string strMeasure {
            get {
                return ResourceManager.GetString("strMeasure", resourceCulture);
            }
        }
        internal static string strMenuID {
            get {
                return ResourceManager.GetString("strMenuID", resourceCulture);
            }
        }
        internal static string strMerchantEmail {
            get {
                return ResourceManager.GetString("strMerchantEmail", resourceCulture);
            }
        }
        internal static string strMessageEPayBG {
            get {
                return ResourceManager.GetString("strMessageEPayBG", resourceCulture);
            }
        }
        internal static string strMessageImageUploadedSuccessfully {
            get {
                return ResourceManager.GetString("strMessageImageUploadedSuccessfully", resourceCulture);
            }
        }
        internal static string strMessageOrderConfirmed {
            get {
                return ResourceManager.GetString("strMessageOrderConfirmed", resourceCulture);
            }
        }
        internal static string strMessageOrderDetailsEmailSubject {
            get {
                return ResourceManager.GetString("strMessageOrderDetailsEmailSubject", resourceCulture);
            }
        }
        internal static string strMessagePaypalPaymentSuccess {
            get {
                return ResourceManager.GetString("strMessagePaypalPaymentSuccess", resourceCulture);
            }
        }
        internal static string strMessagePaypalSubject {
            get {
                return ResourceManager.GetString("strMessagePaypalSubject", resourceCulture);
            }
        }
        internal static string strMessageResetPasswordEmail {
            get {
                return ResourceManager.GetString("strMessageResetPasswordEmail", resourceCulture);
            }
        }
        internal static string strMessageResetPasswordSubject {
            get {
                return ResourceManager.GetString("strMessageResetPasswordSubject", resourceCulture);
            }
        }
        internal static string strModifyDate {
            get {
                return ResourceManager.GetString("strModifyDate", resourceCulture);
            }
        }
        internal static string strMOL {
            get {
                return ResourceManager.GetString("strMOL", resourceCulture);
            }
        }
        internal static string strName {
            get {
                return ResourceManager.GetString("strName", resourceCulture);
            }
        }
        internal static string strnavigation {
            get {
                return ResourceManager.GetString("strnavigation", resourceCulture);
            }
        }
        internal static string strNewAdmin {
            get {
                return ResourceManager.GetString("strNewAdmin", resourceCulture);
            }
        }
        internal static string strNewMenuItem {
            get {
                return ResourceManager.GetString("strNewMenuItem", resourceCulture);
            }
        }
        internal static string strNewPage {
            get {
                return ResourceManager.GetString("strNewPage", resourceCulture);
            }
        }
        internal static string strNewPassword {
            get {
                return ResourceManager.GetString("strNewPassword", resourceCulture);
            }
        }
        internal static string strNewRegistration {
            get {
                return ResourceManager.GetString("strNewRegistration", resourceCulture);
            }
        }
        internal static string strnextArrowImage {
            get {
                return ResourceManager.GetString("strnextArrowImage", resourceCulture);
            }
        }
        internal static string strnextForecast {
            get {
                return ResourceManager.GetString("strnextForecast", resourceCulture);
            }
        }
        internal static string strNo {
            get {
                return ResourceManager.GetString("strNo", resourceCulture);
            }
        }
        internal static string strNoActiveConversation {
            get {
                return ResourceManager.GetString("strNoActiveConversation", resourceCulture);
            }
        }
        internal static string strNoImages {
            get {
                return ResourceManager.GetString("strNoImages", resourceCulture);
            }
        }
        internal static string strNoItemsInCurrentGroup {
            get {
                return ResourceManager.GetString("strNoItemsInCurrentGroup", resourceCulture);
            }
        }
        internal static string strNonPaid {
            get {
                return ResourceManager.GetString("strNonPaid", resourceCulture);
            }
        }
        internal static string strNoOperatorAvailable {
            get {
                return ResourceManager.GetString("strNoOperatorAvailable", resourceCulture);
            }
        }
        internal static string strNormalPage {
            get {
                return ResourceManager.GetString("strNormalPage", resourceCulture);
            }
        }
        internal static string strNote {
            get {
                return ResourceManager.GetString("strNote", resourceCulture);
            }
        }
        internal static string stroddBackground {
            get {
                return ResourceManager.GetString("stroddBackground", resourceCulture);
            }
        }
        internal static string strOlderVersions {
            get {
                return ResourceManager.GetString("strOlderVersions", resourceCulture);
            }
        }
        internal static string strOldPassword {
            get {
                return ResourceManager.GetString("strOldPassword", resourceCulture);
            }
        }
        internal static string strOldPasswordDontMatch {
            get {
                return ResourceManager.GetString("strOldPasswordDontMatch", resourceCulture);
            }
        }
        internal static string stropacity {
            get {
                return ResourceManager.GetString("stropacity", resourceCulture);
            }
        }
        internal static string strOpenGallery {
            get {
                return ResourceManager.GetString("strOpenGallery", resourceCulture);
            }
        }
        internal static string strOperators {
            get {
                return ResourceManager.GetString("strOperators", resourceCulture);
            }
        }
        internal static string strOrderDateTime {
            get {
                return ResourceManager.GetString("strOrderDateTime", resourceCulture);
            }
        }
        internal static string strOrderedProducts {
            get {
                return ResourceManager.GetString("strOrderedProducts", resourceCulture);
            }
        }
        internal static string strOrderNo {
            get {
                return ResourceManager.GetString("strOrderNo", resourceCulture);
            }
        }
        internal static string strOrderPayment {
            get {
                return ResourceManager.GetString("strOrderPayment", resourceCulture);
            }
        }
        internal static string strOrdersDescriptionFormat {
            get {
                return ResourceManager.GetString("strOrdersDescriptionFormat", resourceCulture);
            }
        }
        internal static string strOrdersHistoryView {
            get {
                return ResourceManager.GetString("strOrdersHistoryView", resourceCulture);
            }
        }
        internal static string strOrderStatus {
            get {
                return ResourceManager.GetString("strOrderStatus", resourceCulture);
            }
        }
        internal static string strOrderStatusCanceled {
            get {
                return ResourceManager.GetString("strOrderStatusCanceled", resourceCulture);
            }
        }
        internal static string strOrderStatusNotProcessed {
            get {
                return ResourceManager.GetString("strOrderStatusNotProcessed", resourceCulture);
            }
        }
        internal static string strOrderStatusProcessed {
            get {
                return ResourceManager.GetString("strOrderStatusProcessed", resourceCulture);
            }
        }
        internal static string strOrderStatusProcessing {
            get {
                return ResourceManager.GetString("strOrderStatusProcessing", resourceCulture);
            }
        }
        internal static string strOrientation {
            get {
                return ResourceManager.GetString("strOrientation", resourceCulture);
            }
        }
        internal static string strOther {
            get {
                return ResourceManager.GetString("strOther", resourceCulture);
            }
        }
        internal static string strOtherData {
            get {
                return ResourceManager.GetString("strOtherData", resourceCulture);
            }
        }
        internal static string strPacking {
            get {
                return ResourceManager.GetString("strPacking", resourceCulture);
            }
        }
        internal static string strpadding {
            get {
                return ResourceManager.GetString("strpadding", resourceCulture);
            }
        }
        internal static string strpaddingBottom {
            get {
                return ResourceManager.GetString("strpaddingBottom", resourceCulture);
            }
        }
        internal static string strpaddingLeft {
            get {
                return ResourceManager.GetString("strpaddingLeft", resourceCulture);
            }
        }
        internal static string strpaddingRight {
            get {
                return ResourceManager.GetString("strpaddingRight", resourceCulture);
            }
        }
        internal static string strpaddingTop {
            get {
                return ResourceManager.GetString("strpaddingTop", resourceCulture);
            }
        }
        internal static string strPage {
            get {
                return ResourceManager.GetString("strPage", resourceCulture);
            }
        }
        internal static string strPageAlreadyExists {
            get {
                return ResourceManager.GetString("strPageAlreadyExists", resourceCulture);
            }
        }
        internal static string strPageContent {
            get {
                return ResourceManager.GetString("strPageContent", resourceCulture);
            }
        }
        internal static string strPageCreateSuccessfull {
            get {
                return ResourceManager.GetString("strPageCreateSuccessfull", resourceCulture);
            }
        }
        internal static string strPageDimensions {
            get {
                return ResourceManager.GetString("strPageDimensions", resourceCulture);
            }
        }
        internal static string strPageNameRestriction {
            get {
                return ResourceManager.GetString("strPageNameRestriction", resourceCulture);
            }
        }
        internal static string strPages {
            get {
                return ResourceManager.GetString("strPages", resourceCulture);
            }
        }
        internal static string strPageSettings {
            get {
                return ResourceManager.GetString("strPageSettings", resourceCulture);
            }
        }
        internal static string strpageSize {
            get {
                return ResourceManager.GetString("strpageSize", resourceCulture);
            }
        }
        internal static string strPaid {
            get {
                return ResourceManager.GetString("strPaid", resourceCulture);
            }
        }
        internal static string strPalletized {
            get {
                return ResourceManager.GetString("strPalletized", resourceCulture);
            }
        }
        internal static string strParameter1InLotsMode {
            get {
                return ResourceManager.GetString("strParameter1InLotsMode", resourceCulture);
            }
        }
        internal static string strParameter2InLotsMode {
            get {
                return ResourceManager.GetString("strParameter2InLotsMode", resourceCulture);
            }
        }
        internal static string strParentID {
            get {
                return ResourceManager.GetString("strParentID", resourceCulture);
            }
        }
        internal static string strParentMenuItem {
            get {
                return ResourceManager.GetString("strParentMenuItem", resourceCulture);
            }
        }
        internal static string strPartner {
            get {
                return ResourceManager.GetString("strPartner", resourceCulture);
            }
        }
        internal static string strPassword {
            get {
                return ResourceManager.GetString("strPassword", resourceCulture);
            }
        }
        internal static string strPayerType {
            get {
                return ResourceManager.GetString("strPayerType", resourceCulture);
            }
        }
        internal static string strPayment {
            get {
                return ResourceManager.GetString("strPayment", resourceCulture);
            }
        }
        internal static string strPaymentByBank {
            get {
                return ResourceManager.GetString("strPaymentByBank", resourceCulture);
            }
        }
        internal static string strPaymentInPlace {
            get {
                return ResourceManager.GetString("strPaymentInPlace", resourceCulture);
            }
        }
        internal static string strPaymentOnDelivery {
            get {
                return ResourceManager.GetString("strPaymentOnDelivery", resourceCulture);
            }
        }
        internal static string strPaymentOnDeliveryEmailList {
            get {
                return ResourceManager.GetString("strPaymentOnDeliveryEmailList", resourceCulture);
            }
        }
        internal static string strPaymentOnDeliveryPageContent {
            get {
                return ResourceManager.GetString("strPaymentOnDeliveryPageContent", resourceCulture);
            }
        }
        internal static string strPaymentOnDeliveryPageImage {
            get {
                return ResourceManager.GetString("strPaymentOnDeliveryPageImage", resourceCulture);
            }
        }
        internal static string strPaymentOnDeliveryPageText {
            get {
                return ResourceManager.GetString("strPaymentOnDeliveryPageText", resourceCulture);
            }
        }
        internal static string strPaymentSettings {
            get {
                return ResourceManager.GetString("strPaymentSettings", resourceCulture);
            }
        }
        internal static string strPaymentStatus {
            get {
                return ResourceManager.GetString("strPaymentStatus", resourceCulture);
            }
        }
        internal static string strPaymentType {
            get {
                return ResourceManager.GetString("strPaymentType", resourceCulture);
            }
        }
        internal static string strPaymentTypeNotDefined {
            get {
                return ResourceManager.GetString("strPaymentTypeNotDefined", resourceCulture);
            }
        }
        internal static string strPaymentView {
            get {
                return ResourceManager.GetString("strPaymentView", resourceCulture);
            }
        }
        internal static string strPaypalCommand {
            get {
                return ResourceManager.GetString("strPaypalCommand", resourceCulture);
            }
        }
        internal static string strPaypalCurrency {
            get {
                return ResourceManager.GetString("strPaypalCurrency", resourceCulture);
            }
        }
        internal static string strPaypalUrl {
            get {
                return ResourceManager.GetString("strPaypalUrl", resourceCulture);
            }
        }
        internal static string strPaypalUrlButton {
            get {
                return ResourceManager.GetString("strPaypalUrlButton", resourceCulture);
            }
        }
        internal static string strPersonalNumber {
            get {
                return ResourceManager.GetString("strPersonalNumber", resourceCulture);
            }
        }
        internal static string strPhone {
            get {
                return ResourceManager.GetString("strPhone", resourceCulture);
            }
        }
        internal static string strPicture {
            get {
                return ResourceManager.GetString("strPicture", resourceCulture);
            }
        }
        internal static string strPopupView {
            get {
                return ResourceManager.GetString("strPopupView", resourceCulture);
            }
        }
        internal static string strPosition {
            get {
                return ResourceManager.GetString("strPosition", resourceCulture);
            }
        }
        internal static string strPost {
            get {
                return ResourceManager.GetString("strPost", resourceCulture);
            }
        }
        internal static string strPostCode {
            get {
                return ResourceManager.GetString("strPostCode", resourceCulture);
            }
        }
        internal static string strprevArrowImage {
            get {
                return ResourceManager.GetString("strprevArrowImage", resourceCulture);
            }
        }
        internal static string strprevForecast {
            get {
                return ResourceManager.GetString("strprevForecast", resourceCulture);
            }
        }
        internal static string strPreview {
            get {
                return ResourceManager.GetString("strPreview", resourceCulture);
            }
        }
        internal static string strPrice {
            get {
                return ResourceManager.GetString("strPrice", resourceCulture);
            }
        }
        internal static string strpriceBackground {
            get {
                return ResourceManager.GetString("strpriceBackground", resourceCulture);
            }
        }
        internal static string strpriceButtonBackground {
            get {
                return ResourceManager.GetString("strpriceButtonBackground", resourceCulture);
            }
        }
        internal static string strPriceCalculationSettings {
            get {
                return ResourceManager.GetString("strPriceCalculationSettings", resourceCulture);
            }
        }
        internal static string strpriceFont {
            get {
                return ResourceManager.GetString("strpriceFont", resourceCulture);
            }
        }
        internal static string strPriceGroup {
            get {
                return ResourceManager.GetString("strPriceGroup", resourceCulture);
            }
        }
        internal static string strpriceImage {
            get {
                return ResourceManager.GetString("strpriceImage", resourceCulture);
            }
        }
        internal static string strPrintBol {
            get {
                return ResourceManager.GetString("strPrintBol", resourceCulture);
            }
        }
        internal static string strPriority {
            get {
                return ResourceManager.GetString("strPriority", resourceCulture);
            }
        }
        internal static string strproceedButtonImg {
            get {
                return ResourceManager.GetString("strproceedButtonImg", resourceCulture);
            }
        }
        internal static string strproceedButtonImgHover {
            get {
                return ResourceManager.GetString("strproceedButtonImgHover", resourceCulture);
            }
        }
        internal static string strproceedFont {
            get {
                return ResourceManager.GetString("strproceedFont", resourceCulture);
            }
        }
        internal static string strProduct {
            get {
                return ResourceManager.GetString("strProduct", resourceCulture);
            }
        }
        internal static string strProductDescription {
            get {
                return ResourceManager.GetString("strProductDescription", resourceCulture);
            }
        }
        internal static string strProductPageView {
            get {
                return ResourceManager.GetString("strProductPageView", resourceCulture);
            }
        }
        internal static string strProductPresentation {
            get {
                return ResourceManager.GetString("strProductPresentation", resourceCulture);
            }
        }
        internal static string strProducts {
            get {
                return ResourceManager.GetString("strProducts", resourceCulture);
            }
        }
        internal static string strproductsBorderRadius {
            get {
                return ResourceManager.GetString("strproductsBorderRadius", resourceCulture);
            }
        }
        internal static string strProductsCategories {
            get {
                return ResourceManager.GetString("strProductsCategories", resourceCulture);
            }
        }
        internal static string strProductsGallery {
            get {
                return ResourceManager.GetString("strProductsGallery", resourceCulture);
            }
        }
        internal static string strProductSize {
            get {
                return ResourceManager.GetString("strProductSize", resourceCulture);
            }
        }
        internal static string strProductsMenuView {
            get {
                return ResourceManager.GetString("strProductsMenuView", resourceCulture);
            }
        }
        internal static string strproductsPriceFont {
            get {
                return ResourceManager.GetString("strproductsPriceFont", resourceCulture);
            }
        }
        internal static string strProductsRotatorView {
            get {
                return ResourceManager.GetString("strProductsRotatorView", resourceCulture);
            }
        }
        internal static string strProductsView {
            get {
                return ResourceManager.GetString("strProductsView", resourceCulture);
            }
        }
        internal static string strProductWeight {
            get {
                return ResourceManager.GetString("strProductWeight", resourceCulture);
            }
        }
        internal static string strPublish {
            get {
                return ResourceManager.GetString("strPublish", resourceCulture);
            }
        }
        internal static string strPublishMenuItem {
            get {
                return ResourceManager.GetString("strPublishMenuItem", resourceCulture);
            }
        }
        internal static string strQuickOrder {
            get {
                return ResourceManager.GetString("strQuickOrder", resourceCulture);
            }
        }
        internal static string strQuickOrders {
            get {
                return ResourceManager.GetString("strQuickOrders", resourceCulture);
            }
        }
        internal static string strRatio {
            get {
                return ResourceManager.GetString("strRatio", resourceCulture);
            }
        }
        internal static string strReceiver {
            get {
                return ResourceManager.GetString("strReceiver", resourceCulture);
            }
        }
        internal static string strReceiverInfo {
            get {
                return ResourceManager.GetString("strReceiverInfo", resourceCulture);
            }
        }
        internal static string strRegisterFormView {
            get {
                return ResourceManager.GetString("strRegisterFormView", resourceCulture);
            }
        }
        internal static string strRejected {
            get {
                return ResourceManager.GetString("strRejected", resourceCulture);
            }
        }
        internal static string strRememberMe {
            get {
                return ResourceManager.GetString("strRememberMe", resourceCulture);
            }
        }
        internal static string strRemove {
            get {
                return ResourceManager.GetString("strRemove", resourceCulture);
            }
        }
        internal static string strremoveFolder {
            get {
                return ResourceManager.GetString("strremoveFolder", resourceCulture);
            }
        }
        internal static string strRepeat {
            get {
                return ResourceManager.GetString("strRepeat", resourceCulture);
            }
        }
        internal static string strReportItemsPerPage {
            get {
                return ResourceManager.GetString("strReportItemsPerPage", resourceCulture);
            }
        }
        internal static string strResetMenuLinks {
            get {
                return ResourceManager.GetString("strResetMenuLinks", resourceCulture);
            }
        }
        internal static string strResetPasswordView {
            get {
                return ResourceManager.GetString("strResetPasswordView", resourceCulture);
            }
        }
        internal static string strRoleError {
            get {
                return ResourceManager.GetString("strRoleError", resourceCulture);
            }
        }
        internal static string strRoles {
            get {
                return ResourceManager.GetString("strRoles", resourceCulture);
            }
        }
        internal static string strrotateBackwardBackground {
            get {
                return ResourceManager.GetString("strrotateBackwardBackground", resourceCulture);
            }
        }
        internal static string strrotateForwardBackground {
            get {
                return ResourceManager.GetString("strrotateForwardBackground", resourceCulture);
            }
        }
        internal static string strrotatingProductsList {
            get {
                return ResourceManager.GetString("strrotatingProductsList", resourceCulture);
            }
        }
        internal static string strrotationSpeed {
            get {
                return ResourceManager.GetString("strrotationSpeed", resourceCulture);
            }
        }
        internal static string strRotator {
            get {
                return ResourceManager.GetString("strRotator", resourceCulture);
            }
        }
        internal static string strSave {
            get {
                return ResourceManager.GetString("strSave", resourceCulture);
            }
        }
        internal static string strSaveConfig {
            get {
                return ResourceManager.GetString("strSaveConfig", resourceCulture);
            }
        }
        internal static string strSaveReminder {
            get {
                return ResourceManager.GetString("strSaveReminder", resourceCulture);
            }
        }
        internal static string strSaveSuccessfull {
            get {
                return ResourceManager.GetString("strSaveSuccessfull", resourceCulture);
            }
        }
        internal static string strSaveToFile {
            get {
                return ResourceManager.GetString("strSaveToFile", resourceCulture);
            }
        }
        internal static string strSearch {
            get {
                return ResourceManager.GetString("strSearch", resourceCulture);
            }
        }
        internal static string strsearchIcon {
            get {
                return ResourceManager.GetString("strsearchIcon", resourceCulture);
            }
        }
        internal static string strSecondUser {
            get {
                return ResourceManager.GetString("strSecondUser", resourceCulture);
            }
        }
        internal static string strSelectConfiguration {
            get {
                return ResourceManager.GetString("strSelectConfiguration", resourceCulture);
            }
        }
        internal static string strSelectFromPageList {
            get {
                return ResourceManager.GetString("strSelectFromPageList", resourceCulture);
            }
        }
        internal static string strSelectGood {
            get {
                return ResourceManager.GetString("strSelectGood", resourceCulture);
            }
        }
        internal static string strSend {
            get {
                return ResourceManager.GetString("strSend", resourceCulture);
            }
        }
        internal static string strSender {
            get {
                return ResourceManager.GetString("strSender", resourceCulture);
            }
        }
        internal static string strMelsaTixddress {
            get {
                return ResourceManager.GetString("strMelsaTixddress", resourceCulture);
            }
        }
        internal static string strSEODescription {
            get {
                return ResourceManager.GetString("strSEODescription", resourceCulture);
            }
        }
        internal static string strSeoItemsGroups {
            get {
                return ResourceManager.GetString("strSeoItemsGroups", resourceCulture);
            }
        }
        internal static string strSEOLink {
            get {
                return ResourceManager.GetString("strSEOLink", resourceCulture);
            }
        }
        internal static string strSEOSettings {
            get {
                return ResourceManager.GetString("strSEOSettings", resourceCulture);
            }
        }
        internal static string strSEOTitle {
            get {
                return ResourceManager.GetString("strSEOTitle", resourceCulture);
            }
        }
        internal static string strseparatorImage {
            get {
                return ResourceManager.GetString("strseparatorImage", resourceCulture);
            }
        }
        internal static string strSerialNumber {
            get {
                return ResourceManager.GetString("strSerialNumber", resourceCulture);
            }
        }
        internal static string strServiceType {
            get {
                return ResourceManager.GetString("strServiceType", resourceCulture);
            }
        }
        internal static string strSettings {
            get {
                return ResourceManager.GetString("strSettings", resourceCulture);
            }
        }
        internal static string strShipmentInfo {
            get {
                return ResourceManager.GetString("strShipmentInfo", resourceCulture);
            }
        }
        internal static string strShoppingCart {
            get {
                return ResourceManager.GetString("strShoppingCart", resourceCulture);
            }
        }
        internal static string strshoppingCartButtonImage {
            get {
                return ResourceManager.GetString("strshoppingCartButtonImage", resourceCulture);
            }
        }
        internal static string strshoppingCartFont {
            get {
                return ResourceManager.GetString("strshoppingCartFont", resourceCulture);
            }
        }
        internal static string strShoppingCartPageView {
            get {
                return ResourceManager.GetString("strShoppingCartPageView", resourceCulture);
            }
        }
        internal static string strShow {
            get {
                return ResourceManager.GetString("strShow", resourceCulture);
            }
        }
        internal static string strShowCode {
            get {
                return ResourceManager.GetString("strShowCode", resourceCulture);
            }
        }
        internal static string strshowDeliveryInfo {
            get {
                return ResourceManager.GetString("strshowDeliveryInfo", resourceCulture);
            }
        }
        internal static string strShowGoodsWithZeroPrice {
            get {
                return ResourceManager.GetString("strShowGoodsWithZeroPrice", resourceCulture);
            }
        }
        internal static string strshowLoginForm {
            get {
                return ResourceManager.GetString("strshowLoginForm", resourceCulture);
            }
        }
        internal static string strShowOldPrice {
            get {
                return ResourceManager.GetString("strShowOldPrice", resourceCulture);
            }
        }
        internal static string strShowProduct {
            get {
                return ResourceManager.GetString("strShowProduct", resourceCulture);
            }
        }
        internal static string strshowQtty {
            get {
                return ResourceManager.GetString("strshowQtty", resourceCulture);
            }
        }
        internal static string strShowQttyCtrl {
            get {
                return ResourceManager.GetString("strShowQttyCtrl", resourceCulture);
            }
        }
        internal static string strshowSearch {
            get {
                return ResourceManager.GetString("strshowSearch", resourceCulture);
            }
        }
        internal static string strShowUnavailableGoods {
            get {
                return ResourceManager.GetString("strShowUnavailableGoods", resourceCulture);
            }
        }
        internal static string strsiteIcon {
            get {
                return ResourceManager.GetString("strsiteIcon", resourceCulture);
            }
        }
        internal static string strsiteTitle {
            get {
                return ResourceManager.GetString("strsiteTitle", resourceCulture);
            }
        }
        internal static string strSize {
            get {
                return ResourceManager.GetString("strSize", resourceCulture);
            }
        }
        internal static string strSlideShowInput {
            get {
                return ResourceManager.GetString("strSlideShowInput", resourceCulture);
            }
        }
        internal static string strslideTime {
            get {
                return ResourceManager.GetString("strslideTime", resourceCulture);
            }
        }
        internal static string strslideTransition {
            get {
                return ResourceManager.GetString("strslideTransition", resourceCulture);
            }
        }
        internal static string strSmtpPort {
            get {
                return ResourceManager.GetString("strSmtpPort", resourceCulture);
            }
        }
        internal static string strSmtpRecipientsList {
            get {
                return ResourceManager.GetString("strSmtpRecipientsList", resourceCulture);
            }
        }
        internal static string strSmtpServer {
            get {
                return ResourceManager.GetString("strSmtpServer", resourceCulture);
            }
        }
        internal static string strSmtpSettings {
            get {
                return ResourceManager.GetString("strSmtpSettings", resourceCulture);
            }
        }
        internal static string strSmtpSubject {
            get {
                return ResourceManager.GetString("strSmtpSubject", resourceCulture);
            }
        }
        internal static string strSoldOut {
            get {
                return ResourceManager.GetString("strSoldOut", resourceCulture);
            }
        }
        internal static string strSource {
            get {
                return ResourceManager.GetString("strSource", resourceCulture);
            }
        }
        internal static string strSourceObjects {
            get {
                return ResourceManager.GetString("strSourceObjects", resourceCulture);
            }
        }
        internal static string strSpecificSettings {
            get {
                return ResourceManager.GetString("strSpecificSettings", resourceCulture);
            }
        }
        internal static string strSpeedyClientError {
            get {
                return ResourceManager.GetString("strSpeedyClientError", resourceCulture);
            }
        }
        internal static string strSpeedyParams {
            get {
                return ResourceManager.GetString("strSpeedyParams", resourceCulture);
            }
        }
        internal static string strStandardOrders {
            get {
                return ResourceManager.GetString("strStandardOrders", resourceCulture);
            }
        }
        internal static string strStartDeliveryProcess {
            get {
                return ResourceManager.GetString("strStartDeliveryProcess", resourceCulture);
            }
        }
        internal static string strstartIndex {
            get {
                return ResourceManager.GetString("strstartIndex", resourceCulture);
            }
        }
        internal static string strStaticView {
            get {
                return ResourceManager.GetString("strStaticView", resourceCulture);
            }
        }
        internal static string strStatus {
            get {
                return ResourceManager.GetString("strStatus", resourceCulture);
            }
        }
        internal static string strStreetName {
            get {
                return ResourceManager.GetString("strStreetName", resourceCulture);
            }
        }
        internal static string strStreetNumber {
            get {
                return ResourceManager.GetString("strStreetNumber", resourceCulture);
            }
        }
        internal static string strStretchElement {
            get {
                return ResourceManager.GetString("strStretchElement", resourceCulture);
            }
        }
        internal static string strTargetMenuItem {
            get {
                return ResourceManager.GetString("strTargetMenuItem", resourceCulture);
            }
        }
        internal static string strTemplatePage {
            get {
                return ResourceManager.GetString("strTemplatePage", resourceCulture);
            }
        }
        internal static string strtemplateType {
            get {
                return ResourceManager.GetString("strtemplateType", resourceCulture);
            }
        }
        internal static string strText {
            get {
                return ResourceManager.GetString("strText", resourceCulture);
            }
        }
        internal static string strTitle {
            get {
                return ResourceManager.GetString("strTitle", resourceCulture);
            }
        }
        internal static string strTo {
            get {
                return ResourceManager.GetString("strTo", resourceCulture);
            }
        }
        internal static string strToBeCalled {
            get {
                return ResourceManager.GetString("strToBeCalled", resourceCulture);
            }
        }
        internal static string strToHistories {
            get {
                return ResourceManager.GetString("strToHistories", resourceCulture);
            }
        }
        internal static string strtopImage {
            get {
                return ResourceManager.GetString("strtopImage", resourceCulture);
            }
        }
        internal static string strTopMenuView {
            get {
                return ResourceManager.GetString("strTopMenuView", resourceCulture);
            }
        }
        internal static string strTotal {
            get {
                return ResourceManager.GetString("strTotal", resourceCulture);
            }
        }
        internal static string strTrackingScript {
            get {
                return ResourceManager.GetString("strTrackingScript", resourceCulture);
            }
        }
        internal static string strType {
            get {
                return ResourceManager.GetString("strType", resourceCulture);
            }
        }
        internal static string strUnavailableQuantityConsideration {
            get {
                return ResourceManager.GetString("strUnavailableQuantityConsideration", resourceCulture);
            }
        }
        internal static string strUnusedObjects {
            get {
                return ResourceManager.GetString("strUnusedObjects", resourceCulture);
            }
        }
        internal static string strUnzipError {
            get {
                return ResourceManager.GetString("strUnzipError", resourceCulture);
            }
        }
        internal static string strUpdate {
            get {
                return ResourceManager.GetString("strUpdate", resourceCulture);
            }
        }
        internal static string strUpdateAppConfigFile {
            get {
                return ResourceManager.GetString("strUpdateAppConfigFile", resourceCulture);
            }
        }
        internal static string strUpdateLogo {
            get {
                return ResourceManager.GetString("strUpdateLogo", resourceCulture);
            }
        }
        internal static string strUploadSuccessfull {
            get {
                return ResourceManager.GetString("strUploadSuccessfull", resourceCulture);
            }
        }
        internal static string strUseChat {
            get {
                return ResourceManager.GetString("strUseChat", resourceCulture);
            }
        }
        internal static string strUseDDP {
            get {
                return ResourceManager.GetString("strUseDDP", resourceCulture);
            }
        }
        internal static string strUseLayout {
            get {
                return ResourceManager.GetString("strUseLayout", resourceCulture);
            }
        }
        internal static string strUser {
            get {
                return ResourceManager.GetString("strUser", resourceCulture);
            }
        }
        internal static string strUserData {
            get {
                return ResourceManager.GetString("strUserData", resourceCulture);
            }
        }
        internal static string strUserInConversation {
            get {
                return ResourceManager.GetString("strUserInConversation", resourceCulture);
            }
        }
        internal static string strUserName {
            get {
                return ResourceManager.GetString("strUserName", resourceCulture);
            }
        }
        internal static string strUserTypeCompany {
            get {
                return ResourceManager.GetString("strUserTypeCompany", resourceCulture);
            }
        }
        internal static string strUserTypePerson {
            get {
                return ResourceManager.GetString("strUserTypePerson", resourceCulture);
            }
        }
        internal static string strUseSnapping {
            get {
                return ResourceManager.GetString("strUseSnapping", resourceCulture);
            }
        }
        internal static string strUseUnavailablePicture {
            get {
                return ResourceManager.GetString("strUseUnavailablePicture", resourceCulture);
            }
        }
        internal static string strVatNumber {
            get {
                return ResourceManager.GetString("strVatNumber", resourceCulture);
            }
        }
        internal static string strVerifyPasswordDontMatch {
            get {
                return ResourceManager.GetString("strVerifyPasswordDontMatch", resourceCulture);
            }
        }
        internal static string strVersion {
            get {
                return ResourceManager.GetString("strVersion", resourceCulture);
            }
        }
        internal static string strViewExistsInPage {
            get {
                return ResourceManager.GetString("strViewExistsInPage", resourceCulture);
            }
        }
        internal static string strViewInsertError {
            get {
                return ResourceManager.GetString("strViewInsertError", resourceCulture);
            }
        }
        internal static string strViews {
            get {
                return ResourceManager.GetString("strViews", resourceCulture);
            }
        }
        internal static string strVshadow {
            get {
                return ResourceManager.GetString("strVshadow", resourceCulture);
            }
        }
        internal static string strWeatherView {
            get {
                return ResourceManager.GetString("strWeatherView", resourceCulture);
            }
        }
        internal static string strWeight {
            get {
                return ResourceManager.GetString("strWeight", resourceCulture);
            }
        }
        internal static string strwidth {
            get {
                return ResourceManager.GetString("strwidth", resourceCulture);
            }
        }
        internal static string strYes {
            get {
                return ResourceManager.GetString("strYes", resourceCulture);
            }
        }
        internal static string strzIndex {
            get {
                return ResourceManager.GetString("strzIndex", resourceCulture);
            }
        }
        internal static string strzoomLevel {
            get {
                return ResourceManager.GetString("strzoomLevel", resourceCulture);
            }
        }
        internal static string strZoomPicsInList {
            get {
                return ResourceManager.GetString("strZoomPicsInList", resourceCulture);
            }
        }
        internal static string _p_Вашата_поръчка_с_наложен_платеж_е_потвърдена_успешно___p__ {
            get {
                return ResourceManager.GetString("<p>Вашата поръчка с наложен платеж е потвърдена успешно!</p>\"", resourceCulture);
            }
        }
    }
}

#pragma warning restore 1591
