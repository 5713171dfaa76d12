/*
 * Builds HTML fragments as strings and MvcHtmlString values for Razor views. Most of them are
 * controls for a layout settings dialog. LayoutViewConfigurationHtml reads each setting's Value as
 * a control kind and hands it to a builder method. Most builders are composed from three shared
 * helpers: translate for resource-backed labels, Select for drop-downs and Table for two-column
 * grids. The controls mark their settings with valuename attributes and CSS classes such as
 * jpicker, dialogNumber and browseServerInput rather than form field names, and no script here
 * reads them. Two pieces of state are shared across calls: a static image-row counter, and the
 * IgnoreCase flag that translate sets on the shared resource manager.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using DrateVan.Infrastructure;
using DrateVan.Infrastructure.Services;
using DrateVan.Models;
using DrateVan.Models.Layout;
using DrateVan.Models.ViewModels;
using DrateVan.Models.WarehousePro;
using System.Linq.Expressions;
using System.Text;

namespace DrateVan.HtmlHelpers
{
    /// <summary>
    /// All members are static. Composite builders call the smaller ones directly rather than
    /// through an HtmlHelper, which is why many of them take no helper argument.
    /// </summary>
    public static class HtmlHelpers
    {
        /// <summary>
        /// Row counter for gallery image rows, kept for the life of the class. Only
        /// CommonGalleryFolderStructure increments it and nothing shown resets it, so data-rowid
        /// values keep rising across folders and across calls.
        /// </summary>
        private static int currentRowID;
        /// <summary>
        /// Renders one checkbox per element of a collection property of the model, with every
        /// checkbox under the same name. The browser therefore posts one value for each checked box
        /// under that single name.
        /// </summary>
        public static MvcHtmlString CheckBoxListFor<TModel, TValue>(this HtmlHelper<TModel> htmlHelper, Expression<Func<TModel, TValue>> expression) where TValue : System.Collections.Generic.IEnumerable<object>
        {
            string name;
            // The expression body must be a member access such as m => m.Tags, or the bare lambda
            // parameter m => m. Any other body shape, such as a method call, fails the
            // MemberExpression cast and throws InvalidCastException.
            if (!(expression.Body is ParameterExpression))
            {
                name = ((MemberExpression)expression.Body).Member.Name;
            }
            else
            {
                name = ((ParameterExpression)expression.Body).Name;
            }

            // The whole list is wrapped in a ul with class checkboxlist, even when the collection
            // is empty; an empty collection yields just the opening and closing tags.
            System.Text.StringBuilder sb = new System.Text.StringBuilder("<ul class='checkboxlist'>");

            // The expression is compiled on every call and run against ViewData.Model. Each
            // element is turned into text with ToString, so a null element throws there.
            IEnumerable<string> loList = expression.Compile()(htmlHelper.ViewData.Model).Select(x => x.ToString());

            foreach (var s in loList)
            {
                var encoded = HttpUtility.HtmlEncode(s);
                // The encoded text is used both as the posted value and as the visible label. For
                // an element "A&B", both become A&amp;B, which the browser decodes back to A&B.
                sb.Append(String.Format("<li><input type='checkbox' name='{0}' value='{1}' />{2}</li>", HttpUtility.HtmlEncode(name), encoded, encoded));
            }

            return new MvcHtmlString(sb.Append("</ul>").ToString());
        }

        /// <summary>
        /// Returns an empty MvcHtmlString for a null or empty message, so a view can call this
        /// unconditionally without emitting an empty div.
        /// </summary>
        public static MvcHtmlString Message(this HtmlHelper htmlHelper, string message)
        {
            if (string.IsNullOrEmpty(message)) return new MvcHtmlString("");
            return new MvcHtmlString("<div class='message'>" + message + "</div>");
        }

        //YesNoList
        public static MvcHtmlString YesNo(this HtmlHelper htmlHelper, bool result)
        {
            // Picks the localized yes or no word from the Dictionary resources; the bool? overload
            // below delegates here once it has a value.
            if (!result)
            {
                return new MvcHtmlString(Resources.Dictionary.strNo);
            }
            return new MvcHtmlString(Resources.Dictionary.strYes);
        }

        // LayoutHelper
        public static MvcHtmlString LayoutHelper(this HtmlHelper htmlHelper, List<LayoutItem> items)
        {
            // Wraps the recursive string builder so views get an MvcHtmlString and the markup is
            // not encoded again.
            return new MvcHtmlString(LayoutItemHtml(items));
        }

        /// <summary>
        /// Emits one div per item that starts with the item name. When an item has child views,
        /// their divs are nested inside its div before it closes, so the nesting depth follows the
        /// ViewsList tree. A null ViewsList simply stops the recursion for that branch.
        /// </summary>
        public static string LayoutItemHtml(List<LayoutItem> items)
        {
            var result = new StringBuilder();

            foreach (var layoutItem in items)
            {
                result.Append(string.Format(@"<div>{0}", layoutItem.ItemName));
                if (layoutItem.ViewsList != null)
                {
                    result.Append(LayoutItemHtml(layoutItem.ViewsList));
                }
                result.Append("</div>");
            }
            return result.ToString();
        }


        // LayoutConfiguration
        private static StringBuilder LayoutConfigurationPageHtml(IEnumerable<LayoutItem> page)
        {
            // Builds one editable row per layout item: add and remove handles, the bind element,
            // the view name and a reload checkbox. Child items are rendered recursively inside the
            // same outer div.
            var result = new StringBuilder();

            foreach (var pageElem in page)
            {
                var checkedStatus = "";
                // ReloadOnTransition is compared as the exact string "True", so "true" or "TRUE"
                // leaves the checkbox unchecked. When it matches, the format writes checked='' as
                // an attribute.
                if (pageElem.ReloadOnTransition == "True")
                {
                    checkedStatus = "checked";
                }

                result.Append(String.Format("<div>" +
                                                    "<div class='layoutRow' >" +
                                                        "<div class='layoutConfigAddRow'></div>" +
                                                        "<div class='layoutConfigRemoveRow'></div>" +
                                                        " <input class='bindElementInput' value='{0}' /> " +
                                                        "<input class='viewInput' value='{1}' />" +
                                                        "<input class='reloadOnPageTransition' type='checkbox' {2}='' />" +
                                                    "</div>", pageElem.BindElement, pageElem.ItemName, checkedStatus));
                // Recurses into ViewsList with no null check here, so every item reached must
                // carry a non-null ViewsList, even if it is empty.
                result.Append(LayoutConfigurationPageHtml(pageElem.ViewsList));
                result.Append("</div>");
            }
            return result;
        }

        /// <summary>
        /// A null value is shown as No. Otherwise it calls the bool overload as a plain static
        /// method, passing null for the unused helper argument.
        /// </summary>
        public static MvcHtmlString YesNo(this HtmlHelper htmlHelper, bool? result)
        {
            if (result == null)
            {
                return new MvcHtmlString(Resources.Dictionary.strNo);
            }
            return YesNo(null, (bool)result);
        }

        // CommonGalleryFolderStructure
        public static MvcHtmlString CommonGalleryFolderStructure(ItemGalleryFolder folder)
        {
            // Renders a folder as a heading followed by a content div. The content div holds the
            // subfolders, rendered recursively, and then this folder's own image table, so child
            // folders appear above the folder's images.
            var sb = new System.Text.StringBuilder();

            sb.Append(String.Format("<div class='folderWrapper'>"));
            sb.Append("<img src='/Content/themes/DemoTheme/Images/folder_icon.png' /><h2 class='folderHeading'>" + HttpUtility.HtmlEncode(folder.Name) + "</h2>");
            sb.Append(String.Format("<div class='folderContent'>"));

            // Recursion has no depth limit, so SubFolders must not contain a cycle. SubFolders and
            // Images must also be non-null, because both are enumerated or counted directly.
            foreach (var subFolder in folder.SubFolders)
            {
                sb.Append(CommonGalleryFolderStructure(subFolder));
            }
            // The table element is written even when the folder has no images, so every folder
            // gets an empty galleryTable to hold rows added later.
            sb.Append("<table class='galleryTable'>");
            if (folder.Images.Count > 0)
            {
                foreach (var image in folder.Images)
                {
                    // Incremented before use, so the first image rendered since the class loaded
                    // gets data-rowid 1. Images in later folders continue the same sequence, for
                    // example 4 and 5 after three earlier images.
                    currentRowID++;
                    // The encoded link is reused in four places: the thumbnail src, the hidden
                    // tbImage input, the visible link input and nowhere else. The file name is
                    // encoded separately.
                    var encodedLink = HttpUtility.HtmlEncode(image.Link);
                    sb.Append("<tr class='imageRow' data-rowid='" + currentRowID + "'>");
                    sb.Append("<td><img src='" + encodedLink + "' style='width:50px; height:30px; border:0px;' /></td>");
                    sb.Append("<td class='fileName'>" + HttpUtility.HtmlEncode(image.CalcFileName) + "</td>");
                    sb.Append("<td style='display:none;'><input class='oneClickSelectable' id='tbImage' name='tbImage' type='text' value='" + encodedLink + "'></td>");
                    sb.Append("<td style='width:150px;' class='resourceLink'><input type='text' value='" + encodedLink + "' /></td>");
                    sb.Append("<td class='deleteResourceCell'><a class='btnDelete'>" + Resources.Dictionary.strDelete + "</a></td>");
                    sb.Append("</tr>");
                }
            }
            sb.Append("</table>");

            sb.Append("</div></div>");
            return new MvcHtmlString(sb.ToString());
        }

        // LayoutViewConfiguration
        public static MvcHtmlString LayoutViewConfigurationHtml(this HtmlHelper htmlHelper, List<StoreLayoutViewSetting> configuration)
        {
            // The opening div is appended before the null check. A null configuration still
            // returns an empty string, because the builder is simply discarded.
            var result = new StringBuilder();
            result.Append("<div class='configurationDialog'>");
            if (configuration == null)
            {
                return new MvcHtmlString("");
            }
            foreach (var configurationElem in configuration)
            {

                // Each setting's Value selects the control kind, and Name becomes the control's
                // valuename. Values that match no case append nothing, so an unknown kind renders
                // as blank space rather than an error.
                switch (configurationElem.Value)
                {
                    case ("color-picker"):
                        result.Append(ColorPicker(configurationElem.Name, configurationElem.Default));
                        break;
                    case ("input"):
                        result.Append(Input(configurationElem.Name, true, configurationElem.Default));
                        break;
                    case ("input-optional"):
                        result.Append(Input(configurationElem.Name, false, configurationElem.Default));
                        break;
                    case ("image-select"):
                        result.Append(ImageSelector(configurationElem.Name, "none", configurationElem.Default));
                        break;
                    case ("background-select"):
                        result.Append(ImageSelector(configurationElem.Name, "background", configurationElem.Default));
                        break;
                    case ("border-input"):
                        result.Append(BorderInput(configurationElem.Name, configurationElem.Default));
                        break;
                    case ("font-input"):
                        result.Append(FontSpecific(configurationElem.Name, configurationElem.Default));
                        break;
                    case ("box-shadow"):
                        result.Append(BoxShadow(configurationElem.Name, configurationElem.Default));
                        break;
                    case ("inputText"):
                        result.Append(TextInput(configurationElem.Name, configurationElem.Default));
                        break;
                    case ("menuOrientation-Input"):
                        // Orientation is rendered as a one-row table whose label cell is empty.
                        // The select's default is the setting's Default, so a Default of
                        // "Vertical" preselects Vertical.
                        result.Append(translate("Orientation") + Table(new string[,] { { "", Select(configurationElem.Name, new string[] { "Horizontal", "Vertical" }, configurationElem.Default) } }) + "<br/>");
                        break;
                    case ("fetchItems-input"):
                        result.Append(translate("FetchItems") + " : " + Select(configurationElem.Name, new string[] { "Yes", "No" }, configurationElem.Default) + "<br/>");
                        break;
                    case ("additionalLinksInput"):
                        // Only this case sends the name to the products-menu variant. The two
                        // links-input cases further down call AdditionalLinksInput with the modes
                        // "TopMenu" and "SlideShowInput".
                        result.Append(ProductsMenuLinksInput(configurationElem.Name));
                        break;
                    case ("renderPriority"):
                        // The setting's Name is passed as the priority, so it becomes the initial
                        // value of the renderPriority text box.
                        result.Append(RenderPriority(configurationElem.Name));
                        break;
                    case ("loginRequired"):
                        result.Append(LoginRequired());
                        break;
                    case ("groups-select"):
                        result.Append(GroupsSelect(configurationElem.Name));
                        break;
                    case ("groups-gallery-select"):
                        result.Append(GroupsGallerySelect(configurationElem.Name));
                        break;
                    case ("item-gallery-select"):
                        result.Append(ItemGallerySelect(configurationElem.Name));
                        break;
                    case ("yesNo"):
                        result.Append("<b>" + YesNo(configurationElem.Name) + "</b>");
                        break;
                    case ("insertRestriction"):
                        result.Append(InsertRestriction(configurationElem.Name));
                        break;
                    case ("rotatingProductsList"):
                        result.Append(RotatingProducts(configurationElem.Name));
                        break;
                    case ("topMenuLinksSelect"):
                        result.Append(AdditionalLinksInput(configurationElem.Name, "TopMenu"));
                        break;
                    case ("SlideShowInput"):
                        result.Append(AdditionalLinksInput(configurationElem.Name, "SlideShowInput"));
                        break;
                    case ("googleMapsViewSettings"):
                        result.Append(GoogleMapsViewSettings());
                        break;
                    case ("weatherViewSettings"):
                        result.Append(WeatherViewSettings());
                        break;
                    case ("productsViewTemplate"):
                        result.Append(ProductsViewTemplateChoice());
                        break;
                    case ("textArea"):
                        // This case always fills the textarea with the
                        // strAlertPaymentOnDeliveryConfirmation resource text and does not read
                        // the setting's Default.
                        result.Append(TextArea(configurationElem.Name, Resources.Dictionary.strAlertPaymentOnDeliveryConfirmation));
                        break;
                }
            }
            result.Append("</div>");
            return new MvcHtmlString(result.ToString());
        }

        /// <summary>
        /// Offers Boxes or List under the fixed valuename templateType. Boxes is preselected
        /// because it is passed as Select's default.
        /// </summary>
        public static string ProductsViewTemplateChoice()
        {
            var result = new StringBuilder();
            result.Append("<b>" + translate("templateType") + "</b>");
            result.Append(Table(new string[,] { { "", Select("templateType",new string [] {"Boxes","List"}, "Boxes") } }));
            return result.ToString();
        }

        /// <summary>
        /// Builds a five-row label and control table for map settings. Map type uses Select with no
        /// default, so no option carries the selected attribute. Zoom and location inputs carry
        /// fixed starting values, and latitude and longitude start empty.
        /// </summary>
        public static string GoogleMapsViewSettings()
        {
            var sb = new StringBuilder();
            sb.Append(
                Table(new string[,]
                      {
                          { translate("mapType"), Select("mapType", new string[] {"HYBRID", "ROADMAP", "SATELLITE", "TERRAIN" }) },
                          { translate("zoomLevel"), "<input class='dialogNumber' valuename='zoomLevel' value='10'  type='text'/>" },
                          { translate("mapsLocation"), "<input class='lmTextInput' type='text' valuename='mapsLocation' value='Sofia Bulgaria' style='width: 120px;' />" },
                          { translate("Latitude"), "<input class='lmTextInput' type='text' valuename='mapsLatitude' style='width: 120px;' />" },
                          { translate("Longitude"), "<input class='lmTextInput' type='text' valuename='mapsLongitude' style='width: 120px;' />" }
                      })
                              );
            sb.Append("<div>" + translate("LocationNote") + "</div>");
            return sb.ToString();
        }

        /// <summary>
        /// Forecast settings follow the same table pattern as the map settings. The language select
        /// has no default, so the browser shows its first option, bg.
        /// </summary>
        public static string WeatherViewSettings()
        {
            var sb = new StringBuilder();
            sb.Append(Table(new string[,]
                                {
                                    {translate("forecastLocation"), "<input class='lmTextInput' type='text' valuename='forecastLocation' value='Sofia' style='width: 120px;' />" },
                                    {translate("locationLabel"), "<input class='lmTextInput' type='text' valuename='locationLabel' style='width: 120px;' />"},
                                    {translate("forecastDays"), "<input class='dialogNumber' valuename='forecastDays' value='7' />"},
                                    {translate("forecastLang"), Select("forecastLang",new string[] {"bg","en","ru"}) }
                                }));
            return sb.ToString();
        }

        /// <summary>
        /// Renders a multi-select whose extra attributes come from the public properties of the
        /// attributes object, read through reflection. Every property value must be non-null,
        /// because ToString is called on it directly.
        /// </summary>
        public static MvcHtmlString MultiSelectList(List<SelectListItem> items, object attributes = null)
        {
            var sb = new StringBuilder();

            sb.Append("<select multiple ");
            //go over all the attributes and render them in the select tag
            if (attributes != null)
            {
                // Each property is written as name='value' with its value taken as-is. For new {
                // size = 5 }, this writes size='5' into the opening tag.
                foreach (var attribute in attributes.GetType().GetProperties())
                {
                    sb.Append(string.Format("{0}='{1}'", attribute.Name, attribute.GetValue(attributes, null).ToString()));
                }
            }
            sb.Append(" >");
            // A null items list still yields an empty select element, so callers may pass null
            // when there is nothing to list.
            if (items != null)
            {
                foreach (var item in items)
                {
                    sb.Append(string.Format("<option value='{0}'>{1}</option>", HttpUtility.HtmlEncode(item.Value), HttpUtility.HtmlEncode(item.Text)));
                }
            }
            sb.Append("</select>");
            return new MvcHtmlString(sb.ToString());
        }

        /// <summary>
        /// Produces an empty multi-select tagged existingProducts, with Add and Remove buttons
        /// beneath it. The list starts with no options, and the valueName is both the select's
        /// valueName and the label's resource key.
        /// </summary>
        public static string RotatingProducts(string valueName)
        {
            var sb = new StringBuilder();
            sb.Append("<b>" + translate(valueName) + "</b><br/>");
            sb.Append(string.Format("<select valueName='{0}' class='existingProducts lmTextInput' multiple ></select>", valueName));
            sb.Append("<table>");
            sb.Append("<tr><td><input class='addProduct ui-button ui-corner-all ui-state-default' style='width:155px' type='button' value='" + translate("Add") + "' /></td><td><input class='removeProducts ui-button ui-corner-all ui-state-default' style='width:155px' type='button' value='" + translate("Remove") + "'/></td></tr>");
            sb.Append("</table>");
            return sb.ToString();
        }

        //SettingsMenu
        public static MvcHtmlString ChatSettings()
        {
            // Chat options: a useChat checkbox, then a one-row table with the greeting text box,
            // then an indented ExpandChatOnStart checkbox, all inside the same outer div.
            var result = new StringBuilder();
            result.Append("<div><input type='checkbox' valuename='useChat' />" + translate("UseChat"));
            result.Append("<div>");
            result.Append(Table(new string[,] {
                                            { translate("GreetingsLine"),"<input type='text' valuename='chatGreetingsLine' class='lmTextInput' style='width : 120px;' value='Welcome to Telbebex eCommerce Pro! This is our live chat.' />"    }
                                            }));
            result.Append("<div style='margin-left: 25px;'>");
            result.Append(YesNo("ExpandChatOnStart"));
            result.Append("</div>");
            result.Append("</div>");
            result.Append("</div>");
            return new MvcHtmlString(result.ToString());
        }

        //AdditionalLinksInput
        public static MvcHtmlString AdditionalLinksInput(string valueName, string mode)
        {
            // The mode string picks the variant. "SlideShowInput" changes the heading and swaps
            // the text field for a browseServerInput source field. "ProductsMenu" adds ID and
            // ParentID rows and a reset button. Any other mode, such as "TopMenu", gets the plain
            // link and text rows.
            var sb = new StringBuilder();
            if (mode.Equals("SlideShowInput"))
            {
                sb.Append(translate("SlideShowInput") + " :<br/>");
            }
            else
            {
                sb.Append(translate("AdditionalLinks") + " :<br/>");
            }
            // The select's valuename is fixed to customLinks whatever valueName is passed, because
            // the parameter is not read in this method.
            sb.Append("<select valuename='customLinks' class='existingLinks lmTextInput' multiple></select>");
            sb.Append("<table class='linksInputTable'>");
            sb.Append("<tr><td>" + translate("Link") + " : </td><td><input class='linkInput lmTextInput' type='text' style='width:140px'/><input class='linkToPage' title='" + translate("SelectFromPageList") + "' type='button' /></td></tr>");
            if (mode.Equals("SlideShowInput"))
            {
                sb.Append("<tr><td>" + translate("Source") + " : </td><td><input class='browseServerInput linkTextInput lmTextInput' type='text' style='width:140px'  /></td></tr>");
            }
            else
            {
                sb.Append("<tr><td>" + translate("Text") + " : </td><td><input class='linkTextInput lmTextInput' type='text' style='width:140px'/></td></tr>");
            }
            // Compared with Equals, which is case sensitive, so the mode must be spelled exactly
            // as "ProductsMenu" to get the extra rows. A null mode throws at the first Equals
            // check.
            if (mode.Equals("ProductsMenu"))
            {
                sb.Append("<tr><td>ID : </td><td><input class='linkID' type='text' style='width:140px'  /></td></tr>");
                sb.Append("<tr><td>" + translate("ParentID") + " : </td><td><input class='linkParentID' type='text' style='width:150px'  /></td></tr>");
            }

            sb.Append("<tr><td colspan=2><input style='width:305px' class='EditLinkButton ui-button ui-corner-all ui-state-default' type='button' value='" + translate("EditSelectedLink") + "' /></td></tr>");
            sb.Append("<tr><td><input style='width:150px' class='addLinkButton ui-button ui-corner-all ui-state-default' type='button' value='" + translate("Add") + "' /></td><td><input style='width:150px' class='removeLinkButton ui-button ui-corner-all ui-state-default' type='button' value='" + translate("Remove") + "'/></td></tr>");
            if (mode.Equals("ProductsMenu"))
            {
                sb.Append("<tr><td colspan=2> <input type='button' class='resetMenuLinks ui-button ui-corner-all ui-state-default' style='width:100%' value='Reset Menu Links' /> </td></tr>");
            }
            sb.Append("</table>");
            return new MvcHtmlString(sb.ToString());
        }

        /// <summary>
        /// Lays out the products-menu editor as a links area. Its first entry is a label marked
        /// linkid -1, followed by Add and Reset buttons that each take half the width.
        /// </summary>
        public static MvcHtmlString ProductsMenuLinksInput(string valueName)
        {
            var sb = new StringBuilder();

            sb.Append("<div class='ProductsMenuLinksInput'>");

            sb.Append("<div class='LinksInputArea'>");
            sb.Append(
                "<div class='itemThumbLabel MenuLinksInputLabel' linkid='-1'>" +
                translate("AdditionalLinks")
                + "</div>"
                );
            sb.Append("</div>");

            sb.Append("<input type='button' class='addNewMenuLink ui-button ui-corner-all ui-state-default' style='width:50%' value='" + translate("Add") + "' />");
            sb.Append("<input type='button' class='resetMenuLinks ui-button ui-corner-all ui-state-default' style='width:50%' value='" + translate("ResetMenuLinks") +"' />");
            sb.Append("</div>");

            return new MvcHtmlString(sb.ToString());
        }


        /// <summary>
        /// Emits an empty div that carries the restriction text in a restriction attribute; the div
        /// has no content of its own.
        /// </summary>
        public static string InsertRestriction(string restriction)
        {
            return string.Format("<div class='insertRestriction' restriction='{0}'></div>", restriction);
        }

        // YesNo
        public static string YesNo(string valueName)
        {
            // The valuename attribute is written unquoted, so valueName must not contain spaces.
            // The label comes from translate, so a name with no resource entry shows up
            // highlighted in red.
            return string.Format("<input type='checkbox' valuename={0} />" + translate(valueName) + "<div></div></br>", valueName);
        }

        // ItemGallerySelect
        public static string ItemGallerySelect(string valueName)
        {
            // Shows a bold caption, then a one-row table. The row pairs an empty span for the
            // selected item with a ChangeItem button tagged itemGallerySelect.
            var result = new StringBuilder();
            result.Append(string.Format("<b>" + translate(valueName) + "</b></br>"));
            result.Append(Table(new string[,] { { "<b><span class='selectedStartItem'></span></b>", "<input type='button' style='width: 150px;' class='itemGallerySelect ui-button ui-corner-all ui-state-default' value='" + translate("ChangeItem") + "' />" } }));
            return result.ToString();
        }

        // GroupsGallerySelect
        public static string GroupsGallerySelect(string valueName)
        {
            // Same layout as ItemGallerySelect, but the span is selectedGroupName and the button
            // is tagged groupsGallerySelect, 130 pixels wide.
            var result = new StringBuilder();
            result.Append(string.Format("<b>" + translate(valueName) + "</b></br>"));
            result.Append(Table(new string[,] { { "<b><span class='selectedGroupName'></span></b>", "<input type='button' style='width: 130px;' class='groupsGallerySelect ui-button ui-corner-all ui-state-default' value='" + translate("ChangeGroup") + "' />" } }));
            return result.ToString();
        }


        // GroupsSelect
        public static string GroupsSelect(string valueName)
        {

            // The nomenclatures service is fetched from the Ninject factory by its concrete type
            // and then cast to the interface. It runs on every call, so each render lists the
            // groups the service holds at that moment.
            var nomService = (INomenclaturesService)NinjectCommonFactory.GetInstance(typeof(NomenclaturesService));
            List<WarehouseProItemsGroup> groups = nomService.ItemGroupsList;

            StringBuilder result = new StringBuilder();
            result.Append(string.Format("<b>" + translate(valueName) + "</b></br>"));
            StringBuilder selectHtml = new StringBuilder();
            selectHtml.Append(string.Format("<select class='dialogSelect' valuename='{0}'>", valueName));
            // One option per item group, with the group ID as value and the HTML-encoded name as
            // text. No option is preselected, so the first group shows by default.
            foreach (WarehouseProItemsGroup item in groups)
            {
                selectHtml.Append(string.Format("<option value='{0}'>{1}</option>", item.ID, HttpUtility.HtmlEncode(item.Name)));
            }

            selectHtml.Append("</select></br>");

            result.Append(Table(new string[,] { { "", selectHtml.ToString() } }));
            return result.ToString();
        }

        /// <summary>
        /// The priority text is placed directly in the value attribute of a text box whose
        /// valuename is fixed to renderPriority.
        /// </summary>
        public static string RenderPriority(string priority)
        {
            return "<div class='renderPriority'><input type='text' value='" + priority + "' valuename='renderPriority' /></div>";
        }

        /// <summary>
        /// Turns a rectangular string matrix into table rows and cells, with cell text inserted as
        /// raw HTML. For new string[,] { { "", x } } it yields one row of two cells, the first
        /// empty, which is how many callers place a control without a label.
        /// </summary>
        public static string Table(string[,] tableMatrix)
        {
            var sbuilder = new StringBuilder();
            sbuilder.Append("<table class='dialogSettingsTable'>");
            // GetLength(0) counts rows and GetLength(1) counts columns. A matrix with zero rows
            // therefore gives an empty table and the clearing div.
            for (int row = 0; row < tableMatrix.GetLength(0); row++)
            {
                sbuilder.Append("<tr>");
                for (int col = 0; col < tableMatrix.GetLength(1); col++)
                {
                    sbuilder.Append(string.Format("<td>{0}</td>", tableMatrix[row, col]));
                }
                sbuilder.Append("</tr>");
            }
            sbuilder.Append("</table>");
            // The clearing div follows every table, so floated content after it starts on a new
            // line.
            sbuilder.Append("<div style='clear:both;'></div>");
            return sbuilder.ToString();
        }

        /// <summary>
        /// Wraps Table for views that need an MvcHtmlString rather than a raw string.
        /// </summary>
        public static MvcHtmlString mvcHtmlTable(string[,] tableMatrix)
        {
            return new MvcHtmlString(Table(tableMatrix));
        }

        /// <summary>
        /// Pairs a useUnavailablePicture checkbox with a browseServerInput text box named
        /// unavailablePicture, and ends with a line break.
        /// </summary>
        public static MvcHtmlString UnavailableGoodsOptions()
        {
            var result = new StringBuilder();
            result.Append("<input type='checkbox' valuename='useUnavailablePicture' /> " + translate("UseUnavailablePicture"));
            result.Append("<div>");
            result.Append(Table(new string[,] { { "", "<input valueName='unavailablePicture' type='text' class='browseServerInput' /> " } }));
            result.Append("</div>");
            result.Append("<br/>");
            return new MvcHtmlString(result.ToString());
        }

        /// <summary>
        /// Slide list editor: an empty customLinks multi-select, a slide text box, a
        /// browseServerInput ID box, and Add and Remove buttons.
        /// </summary>
        public static MvcHtmlString SlideShowInput(string valueName)
        {
            var sb = new StringBuilder();
            sb.Append(translate("SlideShow") + " :<br/>");
            sb.Append("<select valuename='customLinks' class='existingLinks' multiple></select>");
            sb.Append("<table class='slidesInputTable'>");
            sb.Append("<tr><td>" + translate("slide") + " : </td><td><input class='linkInput' type='text' style='width:150px'/></td></tr>");
            sb.Append("<tr><td>ID : </td><td><input class='browseServerInput' type='text' style='width:150px'  /></td></tr>");
            sb.Append("<tr><td><input style='width:150px' class='addLinkButton ui-button ui-corner-all ui-state-default' type='button' value='" + translate("Add") + "' /></td><td><input style='width:150px' class='removeLinkButton ui-button ui-corner-all ui-state-default' type='button' value='" + translate("Remove") + "'/></td></tr>");
            sb.Append("</table>");
            return new MvcHtmlString(sb.ToString());
        }

        /// <summary>
        /// The parameterless overload renders an empty configVersions select plus the ChangeVersion
        /// button, with no current version shown.
        /// </summary>
        public static MvcHtmlString VersionSelect()
        {
            var sb = new StringBuilder();
            // Passing an empty option array gives a select with no options.
            sb.Append("<span>" + translate("OlderVersions") + " : " + Select("configVersions", new string[] { }) + " </span>");
            sb.Append("<input class='ui-button ui-corner-all ui-state-default' id='changeVersionButton' type='button' value='" + translate("ChangeVersion") + "' />");
            return new MvcHtmlString(sb.ToString());
        }

        // VersionSelect
        public static MvcHtmlString VersionSelect(List<StoreLayoutConfiguration> backupVersions, DateTime versionInput)
        {
            // The linked list is filled with AddFirst after sorting ascending, so it ends in
            // descending order. Versions 1, 2 and 3 come out as 3, 2, 1, and the newest backup is
            // listed first.
            LinkedList<string> dates = new LinkedList<string>();
            // Reassigning the parameter to a sorted copy leaves the caller's list in its original
            // order.
            backupVersions = backupVersions.OrderBy(e => e.Version).ToList<StoreLayoutConfiguration>();
            foreach (StoreLayoutConfiguration backup in backupVersions)
            {
                // Each version is shown as its ToString text, and the same text becomes the option
                // value through Select.
                dates.AddFirst(backup.Version.ToString());
            }
            StringBuilder sb = new StringBuilder();

            sb.Append("<span id='configVersion' configversion='" + versionInput.ToString() + "'>" + translate("ConfigVersion") + " : <b>" + versionInput.ToString() + "</b></span><br/>");
            sb.Append("<span>" + translate("OlderVersions") + " : " + Select("configVersions", dates.ToArray()) + " </span>");
            sb.Append("<input id='changeVersionButton' type='button' value='" + translate("ChangeVersion") + "' />");
            return new MvcHtmlString(sb.ToString());
        }

        public static MvcHtmlString InputText(string valueName, string defaultValue = "")
        {
            // Writes the literal text "str" plus valueName before the input instead of looking it
            // up through translate. For "Width", the visible text is strWidth.
            return new MvcHtmlString(String.Format("{0}<input type='text' value='{1}' />", "str" + valueName, defaultValue));
        }

        // LayoutSelector
        public static MvcHtmlString LayoutSelect(Dictionary<string, object> pages, string id)
        {
            // Builds the useLayout drop-down. None is always the first option, and then each page
            // whose settings mark it as a LayoutPage follows.
            StringBuilder sb = new StringBuilder();


            sb.Append(translate("UseLayout") + " : ");
            sb.Append(string.Format("<select id='{0}' class='layoutSelector lmTextInput ' valueName='useLayout'>", id));
            sb.Append("<option value='None'>None</option>");
            // A null pages dictionary yields a select with only the None option.
            if (pages != null)
            {
                foreach (var page in pages)
                {
                    // The globalSettings entry is skipped because it is not a page. Every other
                    // value must be a Dictionary<string, object> with a settings dictionary
                    // holding pageType, or the casts and lookups throw.
                    if (page.Key == "globalSettings") continue;
                    Dictionary<string, object> pageData = (Dictionary<string, object>)page.Value;
                    Dictionary<string, object> settings = (Dictionary<string, object>)pageData["settings"];

                    // Equals compares pageType to the exact string "LayoutPage", so only pages of
                    // that type become options, each using its key as both value and text.
                    if (settings["pageType"].Equals("LayoutPage"))
                    {
                        sb.Append(string.Format("<option value='{0}'>{0}</option>", page.Key));
                    }
                }
            }
            sb.Append("</select><br/>");

            return new MvcHtmlString(sb.ToString());
        }

        public static MvcHtmlString DefaultPageSelect(Dictionary<string, object> pages)
        {
            var pageNames = new LinkedList<string>();

            // Unlike LayoutSelect, there is no null check here, so pages must not be null.
            foreach (var page in pages)
            {
                if (page.Key.Equals("globalSettings")) continue;
                // AddFirst reverses the dictionary's enumeration order. Pages enumerated as Home,
                // About give options About, Home, and no option is preselected.
                pageNames.AddFirst(page.Key);
            }

            return new MvcHtmlString("<div><b>" + translate("DefaultPage") + " :</b>" + Table(new string[,] { { "", Select("defaultPage", pageNames.ToArray()) } }) + "</div><br/>");
        }

        // loginRequired
        public static MvcHtmlString LoginRequired()
        {
            // Emits an empty div with class loginRequired, used by the dispatcher for the
            // loginRequired setting.
            return new MvcHtmlString("<div class='loginRequired'></div>");
        }

        // BoxShadow
        public static MvcHtmlString BoxShadow(string valueName, string defaultValue = "000000,0,0,0")
        {
            // The default is split on commas into color, horizontal offset, vertical offset and
            // blur, so it must have at least four parts or the indexing below throws. The default
            // "000000,0,0,0" gives color 000000 and zeros for the three numbers.
            var defaults = defaultValue.Split(',');

            var result = new StringBuilder();
            result.Append(string.Format("<div><input type='checkbox' valuename=use{0} />{1}", valueName, translate(valueName)));
            result.Append(Table(new string[,]
                                {
                                    {translate("Color"), string.Format("<input valueName='{0}' class='jpicker' value='{1}' /><div class='colorThumbnail'></div>",valueName+"Color", defaults[0])},
                                    {translate("Hshadow"),string.Format("<input valuename='{0}' class='dialogNumber' value='{1}' />",valueName+"Hor", defaults[1] ) },
                                    {translate("Vshadow"),string.Format("<input valuename='{0}' class='dialogNumber' value='{1}' />",valueName+"Vert", defaults[2] )},
                                    {translate("Blur"),string.Format("<input valuename='{0}' class='dialogNumber' value='{1}' />",valueName+"Blur", defaults[3] )}
                                }
                                ));
            result.Append("</div>");
            return new MvcHtmlString(result.ToString());
        }

        // translate
        public static string translate(string valueName)
        {
            // IgnoreCase is set on the shared resource manager on every call, so lookups such as
            // "strcolor" and "strColor" find the same entry.
            Resources.Dictionary.ResourceManager.IgnoreCase = true;
            // Every key is looked up with the str prefix. translate("Color") reads the resource
            // strColor in the current UI culture.
            string translation = Resources.Dictionary.ResourceManager.GetString(("str" + valueName));
            // A missing entry returns the raw valueName inside a red span instead of throwing, so
            // untranslated labels are visible on the page.
            if (translation == null)
            {
                return string.Format("<span style='background-color:red;'>{0}</span>", valueName);
            }
            return translation;
        }

        // FontSpecific
        public static string FontSpecific(string valueName, string defaultValue = "000000,12,")
        {
            // The default splits into color, size and weight. The default "000000,12," gives three
            // parts, the last one empty, so no weight option matches and the weight select starts
            // unselected.
            var defaults = defaultValue.Split(',');

            var result = new StringBuilder();
            result.Append(String.Format("<div><input type='checkbox' valuename=use{0} />{1}", valueName, translate(valueName)));
            result.Append(
                Table(new string[,]
                          {
                              {translate("Color"), string.Format("<input valueName='{0}Color' value='{1}'  class='jpicker' /><div class='colorThumbnail'></div>", valueName, defaults[0])},
                              {translate("Width"), string.Format("<input valuename='{0}Size' value='{1}' class='dialogNumber' />", valueName, defaults[1])},
                              {translate("Weight"), Select(valueName + "Weight",new[] {"normal", "bold", "bolder", "lighter"},defaults[2]) }
                          }));
            result.Append("</div>");
            return result.ToString();
        }

        // Select
        public static string Select(string valueName, string[] options, string defaultValue = "")
        {
            // Renders a select whose option values equal their text. The option whose text matches
            // defaultValue exactly gets the selected attribute, and with the default "" none does
            // unless an option is itself empty.
            var result = new StringBuilder();
            // The valuename attribute is unquoted, so valueName must be a single token without
            // spaces.
            result.Append(string.Format("<select class='dialogSelect' valuename={0}>", valueName));
            foreach (var option in options)
            {
                var selected = "";
                // The match is an exact, case-sensitive string comparison. When options repeat the
                // default, each copy is marked selected.
                if (option == defaultValue)
                {
                    selected = "selected = selected";
                }
                result.Append(string.Format("<option {0} value='{1}'>{1}</option>", selected, option));
            }
            result.Append("</select>");
            return result.ToString();
        }

        // Fonts
        public static string FontCommon(string valueName)
        {
            // Font weight and family selects sit under a use checkbox. Neither select passes a
            // default, so each shows its first option.
            var result = new StringBuilder();
            result.Append(String.Format("<div><input type='checkbox' valuename=use{0} />{1}", valueName, translate(valueName)));
            result.Append("<div>");
            result.Append(Table(new string[,]
                                    {
                                        {translate("FontWeight"),Select(valueName + "Weight",new string[] { "normal", "bold", "bolder", "lighter"})},
                                        {translate("FontFamily"), Select(valueName + "Family",
                                            new string[] { 
                                                "Times New Roman, Times, serif",
                                                "Arial Black, Gadget, sans-serif",
                                                "Impact, Charcoal, sans-serif",
                                                "Comic Sans MS, cursive, sans-serif",
                                                "Microsoft Sans Serif",
                                                "Courier New, Courier, monospace"
                                            }
                                                               )}


                                    }
                                    )
                              );
            result.Append("</div></div>");
            return result.ToString();
        }

        //BorderInput
        public static MvcHtmlString BorderInput(string valueName, string defaultValue = "000000,,0")
        {
            // The default must split into at least three parts. Only parts 0 and 2 are read, as
            // color and width, so "000000,,0" gives color 000000 and width 0, and the style select
            // starts on solid.
            var defaults = defaultValue.Split(',');

            var result = new StringBuilder();
            result.Append(string.Format("<div><input type='checkbox' valuename=use{0} />{1}", valueName, translate(valueName)));
            result.Append(Table(
                new string[,]
                    {
                        { translate("BorderColor"),string.Format("<input valueName='{0}' class='jpicker' value='{1}' /><div class='colorThumbnail'></div>",valueName + "Color", defaults[0]) },
                        { translate("BorderStyle"),Select(valueName + "Style",new[]{"solid","dashed","dotted","ridge","double","groove","inset","outset"}) },
                        { translate("BorderWidth"), string.Format("<input valuename='{0}' value='{1}' class='dialogNumber' value='0' />", valueName + "Width", defaults[2] )}
                    }
                ));
            result.Append("</div>");
            return new MvcHtmlString(result.ToString());
        }

        // ColorPicker
        public static MvcHtmlString ColorPicker(string valueName, string defaultValue = "000000")
        {
            // A use checkbox plus a one-row table holding a jpicker input seeded with
            // defaultValue, 000000 unless another color is passed.
            var result = new StringBuilder();
            result.Append(string.Format(@"<div><input type='checkbox' valuename='use{0}' />{1}", valueName, translate(valueName)));
            result.Append(
                Table(new string[,]
                      { { translate("Color"), string.Format("<input valueName='{0}' class='jpicker' value='{1}' /><div class='colorThumbnail'></div>", valueName, defaultValue) } })
                      );
            result.Append("</div>");
            return new MvcHtmlString(result.ToString());
        }

        // Input
        public static MvcHtmlString Input(string valueName, bool required, string defaultValue = "")
        {
            // Required inputs get a bold label and a plain dialogNumber box. Optional ones get a
            // use checkbox and no bold label, letting the dialog tell whether the value should
            // apply at all.
            if (required)
                return new MvcHtmlString("<b>" + translate(valueName) + "</b><br/>" + Table(new string[,] { { "", string.Format("<input class='dialogNumber' valuename='{0}' value='{1}'  type='text'/>", valueName, defaultValue) } }));
            // The table markup is concatenated into the format string before formatting, so the
            // {0} and {1} inside it are filled by this outer Format as well.
            return new MvcHtmlString(string.Format(@"<div><input type='checkbox' valuename='use{0}' />{1}" + Table(new string[,] { { "", string.Format(@"<input class='dialogNumber' valuename='{0}' value='{1}' type='text'/>", valueName, defaultValue) } }) + "</div>", valueName, translate(valueName)));
        }

        //CommonViewSettings
        public static MvcHtmlString CommonViewSettings(this HtmlHelper htmlHelper)
        {
            // Assembles the common widget settings in a fixed order: size in its own
            // widgetSizeArea div, then stacking order, opacity, background, border, radius,
            // shadow, font, background image and a free css textarea. Each control uses its
            // builder's default values.
            var result = new StringBuilder();
            result.Append("<div class='widgetSizeArea'>");
            // Width and height default to 200, and the StretchElement checkbox sits between them
            // inside the size area.
            result.Append(Input("width", true, "200"));
            result.Append(YesNo("StretchElement"));
            result.Append(Input("height", true, "200"));
            result.Append("</div>");
            result.Append(Input("zIndex", true, "2"));
            result.Append(Input("opacity", true, "1"));

            result.Append(ColorPicker("backgroundColor"));
            result.Append(BorderInput("border"));
            result.Append(Input("borderRadius", false));
            result.Append(BoxShadow("boxShadow"));

            result.Append(FontCommon("font"));
            result.Append(ImageSelector("backgroundImage", "background", "", true));


            result.Append(TextArea("css"));
            return new MvcHtmlString(result.ToString());
        }

        //ToggleEffects
        public static string ToggleEffects()
        {
            // The label text here is fixed English rather than a translate lookup, and the select
            // offers None, Fade and Slide with no preselection.
            var result = new StringBuilder();
            result.Append(string.Format(@"<div><input type='checkbox' valuename='useToggleEffects' />Use toggle effects"));
            result.Append(Table(new string[,] { { "Toggle effects", Select("toggleEffects", new[] { "None", "Fade", "Slide" }) } }));
            result.Append("</div>");
            return result.ToString();
        }

        //TextInput
        public static MvcHtmlString TextInput(string valueName, string defaultValue = "")
        {
            // A bold translated label followed by an lmTextInput text box seeded with
            // defaultValue, all inside one div.
            var result = new StringBuilder();
            result.Append("<div>");
            result.Append(string.Format(@"<b>{0}</b> ", translate(valueName)));
            result.Append(string.Format(@"<input class='lmTextInput' type='text' valuename='{0}' value='{1}' />", valueName, defaultValue));
            result.Append("</div>");
            return new MvcHtmlString(result.ToString());
        }

        //ImageSelector
        public static MvcHtmlString ImageSelector(string valueName, string mode, string defaultValue = "", bool useControl = true)
        {
            // useControl decides whether the label is a use checkbox or a bold caption. Every call
            // shown passes true or leaves the default, which is also true.
            var result = new StringBuilder();
            result.Append("<div>");
            if (useControl)
            {
                result.Append(string.Format(@"<input type='checkbox' valuename='use{0}' />{1}", valueName, translate(valueName)));
            }
            else
            {
                result.Append(string.Format(@"<b>{0} : </b>", translate(valueName)));
            }

            result.Append("<div>");
            // The default single-row table carries defaultValue in the source input. It is held in
            // a dynamic variable and may be replaced below.
            dynamic settings =
                Table(new string[,]
                          {
                              {translate("Source"), string.Format("<input valueName={0} value='{1}' type='text' class='browseServerInput' /> ",valueName,defaultValue)}
                          });
            // In background mode the table is rebuilt with Repeat and Size selects. The rebuilt
            // source input has no value attribute, so defaultValue is not shown in that mode. Any
            // other mode, such as "none", keeps the single source row.
            if (mode.Equals("background"))
            {
                settings =
                    Table(new string[,]
                              {
                                  {translate("Source"), string.Format(@"<input valueName={0} type='text' class='browseServerInput' /> ",valueName )},
                                  {translate("Repeat"),Select(valueName+"Repeat",new[]{"no-repeat","repeat","repeat-x","repeat-y"})},
                                  {translate("Size"),Select(valueName+"Size",new[]{"auto","100% 100%","contain","cover"})}
                              }
                                  );
            }
            result.Append(settings);
            result.Append("</div></div>");
            return new MvcHtmlString(result.ToString());
        }

        //TextArea
        public static string TextArea(string valueName, string text = "")
        {
            // The index-1 slot is the translated label and the index-2 slot is the starting text,
            // placed as-is between the textarea tags. With the default empty text the textarea
            // starts blank.
            return string.Format("<div>{1}:</br><textarea valueName='{0}' class='cssInput'>{2}</textarea></div>", valueName, translate(valueName), text);
        }
    }
}
