<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="bulkimport.aspx.vb" Inherits="admin_passwords_bulkimport" ViewStateEncryptionMode="Always" AsyncTimeout="3600" EnableSessionState="True" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <link runat="server" href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
    <link runat="server" href="~/App_Themes/Menu.Metro.css"  rel="stylesheet" type="text/css" />
    <title></title>
    <asp:Literal runat="server" ID="litHead"></asp:Literal>

    <telerik:RadCodeBlock runat="server">
        <style type="text/css">
            /* uploaded files list */
            .uploadedFiles, .invalidFiles {
                list-style: none;
                margin: 10px 0 20px 0;
                padding: 0;
                width: 400px;
            }

                .uploadedFiles li, .invalidFiles li {
                    background: url('<%= Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png") %>') -0px -44px no-repeat #FFFFE0;
                    border: 1px solid #ddd;
                    border-radius: 3px;
                    font-family: Tahoma;
                    font-size: 11px;
                    margin: 0 0 3px 0;
                    padding: 4px;
                }
        </style>
    </telerik:RadCodeBlock>
<script type="text/javascript" language="javascript">
    //We have to cancel Ajax if the user clicks on the ExportButton, due to the error below (remember to include the ClientEvents for RadAjaxManager, and the AjaxUpdateControl as well):
    //Sys.WebForms.PageRequestManagerParserErrorException: The message received from the server could not be parsed. Common causes for this error are when the response is modified by calls to Response.Write(), response filters, HttpModules, or server trace is enabled.
    function onRequestStart(sender, args) {

        if (args.get_eventTarget().indexOf("GenerateButton") >= 0) {
            args.set_enableAjax(false);
        }
    }

    function startImport() {
        document.getElementById('StatusLabel').innerText = 'Status: Importing Passwords, Please Wait...';
        document.getElementById('loadingImage').style.display = 'block';
    }

    function testImport() {
        document.getElementById('StatusLabel').innerText = 'Status: Testing Import, Please Wait...';
        document.getElementById('loadingImage').style.display = 'block';
    }

</script>
</head>
<body>
    <form id="form1" runat="server">
<telerik:RadScriptManager runat="server" ID="RadScriptManager1" AsyncPostBackTimeout="3600" />
    <!-- Cannot use a RadAjaxManager or have the RadUpload embedded in a AjaxPanel - it requires a full page postback -->
    <div id="outerPageContainer" class="outerPageContainer" style="overflow: auto;">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
            <div id="paddingContainer" class="paddingContainer">
         <div class="title"><asp:Image runat="server" ID="Image2" ImageUrl="~/images/black-import-16.png" ImageAlign="Baseline" />&nbsp;Bulk Password Import</div> 
    <div class="line" style="width: 220px;"></div>  
        <br />
        <telerik:RadCodeBlock runat="server" ID="RadCodeBlock1">
            To import multiple passwords in to one or more Password Lists at a time, please follow the instructions on each of the Tabs below.
            <br /><br /><br />
        </telerik:RadCodeBlock>

        <telerik:RadTabStrip runat="server" ID="RadTabStrip1" Skin="Metro" CausesValidation="false" SelectedIndex="0" MultiPageID="RadMultiPage1" Orientation="HorizontalTop" Width="877px">
    <Tabs>
        <telerik:RadTab Text="Step 1 - Generate CSV Template"></telerik:RadTab>
        <telerik:RadTab Text="Step 2 - Populate Template with Data"></telerik:RadTab>
        <telerik:RadTab Text="Step 3 - Import Data"></telerik:RadTab>
    </Tabs>
</telerik:RadTabStrip>

        <telerik:RadMultiPage runat="server" ID="RadMultiPage1" SelectedIndex="0" Width="875px" CssClass="multiPage">
            <!-- Beginning of Step 1 Tab -->

            <telerik:RadPageView runat="server" ID="Step1PageView">
                
                 <div style="padding: 20px;">
                    To create a CSV template file ready for you to enter data into it, please click on the button below. Once you have saved the csv template, you can continue to the <strong>'Step 2 - Populate Template with Data'</strong> tab.
                    <br /><br />
                    <strong>Note 1: </strong>The PasswordListID column must be populated, and you can determine the values required here by returning to the previous screen and either Exporting the list of Password Lists, or by clicking on the 'Toggle ID Column Visibility' button
                    <br /><br />
                    <strong>Note 2: </strong>Some Password Lists may not use all the fields in this CSV template, or Generic Fields may be named differently, so enter or omit data as appropriate
                    <br /><br />
                    <strong>Note 3: </strong>Various compliance checks <strong>will not</strong> be performed with this import i.e. Bad Passwords, Password Strength Compliance & Mandatory fields.
                    
                    <br /><br /><br />
                    <asp:LinkButton runat="server" ID="GenerateButton" CssClass="stLink2" Text="Generate CSV Template" />

                 </div>
            </telerik:RadPageView>

            <!-- End of Step 1 Tab -->


            <!-- Beginning of Step 2 Tab -->

            <telerik:RadPageView runat="server" ID="Step2PageView">

                <div style="padding: 20px;">
                Now that you have a saved CSV Template, below are the columns you are expected to populate with data as appropriate.
                <br /><br />
                Once you have finished populating your CSV file and saved it, please click on the <strong>'Step 3 - Import Data'</strong> tab.
                <br /><br /><br />

                <table cellpadding="0" cellspacing="0">
                    <tr>
                        <td valign="top">
                            <telerik:RadGrid runat="server" ID="RadGrid1" Skin="Metro" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false" AllowColumnResize="True" ShowStatusBar="true" EnableLinqExpressions="false" Width="400px" PageSize="20">
                                <PagerStyle Mode="Advanced" />

                                <MasterTableView DataKeyNames="ColumnName, Size, Required" ClientDataKeyNames="ColumnName, Size, Required" AllowFilteringByColumn="false">

                                    <PagerStyle Mode="NextPrev" />

                                    <Columns>
                                        <telerik:GridTemplateColumn UniqueName="ColumnName" DataField="ColumnName" SortExpression="ColumnName" ItemStyle-HorizontalAlign="Left" HeaderText="Column Name" HeaderStyle-HorizontalAlign="Left">
                                            <ItemTemplate>
                                     <%#HttpUtility.HtmlEncode(Eval("ColumnName").ToString())%>
			                        </ItemTemplate>
                                        </telerik:GridTemplateColumn>

                                        <telerik:GridTemplateColumn UniqueName="Size" DataField="Size" SortExpression="Size" ItemStyle-HorizontalAlign="Center" HeaderStyle-HorizontalAlign="Center" DataType="System.String" HeaderText="Size (Max)" HeaderStyle-Width="80px">
                                            <ItemTemplate>
                                    <%#HttpUtility.HtmlEncode(Eval("Size").ToString())%>
                                    </ItemTemplate>
                                        </telerik:GridTemplateColumn>

                                        <telerik:GridTemplateColumn UniqueName="Required" DataField="Required" SortExpression="Required" ItemStyle-HorizontalAlign="Center" HeaderStyle-HorizontalAlign="Center" DataType="System.String" HeaderText="Required" HeaderStyle-Width="85px">
                                            <ItemTemplate>
                                    <asp:Image runat="server" ID="RequiredImage" BorderWidth="0px" ImageUrl='<%# IIf(DataBinder.Eval(Container.DataItem, "Required") = "True", "/images/yes.png", "/images/no.png") %>' Style="vertical-align: middle;" />
                                    </ItemTemplate>
                                        </telerik:GridTemplateColumn>

                                    </Columns>
                                </MasterTableView>

                                <GroupingSettings CaseSensitive="false" />

                                <ClientSettings AllowColumnsReorder="false" EnableRowHoverStyle="true">
                                    <Selecting AllowRowSelect="false" />
                                    <Resizing AllowColumnResize="true" AllowRowResize="false" ResizeGridOnColumnResize="false" AllowResizeToFit="True" ClipCellContentOnResize="False" EnableRealTimeResize="False" />
                                </ClientSettings>


                                <FilterMenu EnableTheming="True" Skin="Windows7">
                                    <CollapseAnimation Duration="200" Type="OutQuint" />
                                </FilterMenu>

                            </telerik:RadGrid>
                        </td>
                        <td valign="top" style="width: 20px;"></td>
                        <td valign="top">
                            <div id="AccountTypeDiv" runat="server">
                            <strong>Please note:</strong> Any Password Lists who have the column 'AccountType' selected can use any of the values displayed in this Listbox.
                            <br /><br />
                             <telerik:RadComboBox ID="ImageComboBox" runat="server" Width="200px" Skin="Metro" AutoPostBack="false" MaxHeight="220px" CausesValidation="false" EmptyMessage="- Available Account Types -" Filter="Contains" AllowCustomText="false" MarkFirstMatch="false">
                                <Items>
                                    <telerik:RadComboBoxItem Text="- Available Account Types -" Value="" Font-Italic="true" />
                                </Items>
                                </telerik:RadComboBox>
                            </div>
                        </td>
                    </tr>
                </table>
                        
                </div>

            </telerik:RadPageView>

            <!-- End of Step 2 Tab -->


            <!-- Beginning of Step 3 Tab -->

            <telerik:RadPageView runat="server" ID="Step3PageView">

             <div style="padding: 20px;">
             Now you are ready to import your newly populated csv template. To do so, please select your CSV file by clicking the <strong>'Select'</strong> button, then click on the <strong>'Import Passwords'</strong> button.
             <br /><br />
             <strong>Please Note: </strong>It is advised you click on the 'Test Import' button first to ensure there are no issues with importing the data.<br />
             <br /><br /><br />

             <table cellpadding="10" cellspacing="0" width="650px">
                <tr>
                    <td valign="top" width="220px">
                        <telerik:RadUpload ID="RadUpload1" Skin="Metro" runat="server" ControlObjectsVisibility="None" TargetFolder="~/upload" 
                             OverwriteExistingFiles="true" AllowedFileExtensions=".csv" Width="150px" /> 
                    </td>
                    <td valign="top">
                        <asp:LinkButton runat="server" ID="TestImportButton" CssClass="stLink2" Text="Test Import" CausesValidation="false" OnClientClick="testImport();" />
                        <asp:LinkButton runat="server" ID="ImportPasswordsButton" CssClass="stLink2" Text="Import Passwords" CausesValidation="false" OnClientClick="startImport()" />
                    </td>
                </tr>
              </table>
                
             </div>

            </telerik:RadPageView>

            <!-- End of Step 3 Tab -->

            </telerik:RadMultiPage>

             <table cellpadding="0" cellspacing="0" border="0" style="padding-top: 10px;">
                <tr>
                    <td style="width: 818px;"><asp:Label runat="server" ID="StatusLabel" Text="Status: " style="float:left; margin-right: 10px;"></asp:Label><asp:Image runat="server" ID="loadingImage" ImageUrl="~/images/loading.gif" CssClass="loadingImage" ImageAlign="AbsMiddle" style="display: none;"/></td>
                    <td style="width: 50px;"><asp:LinkButton runat="server" ID="CancelButton" CssClass="stLink2" CausesValidation="false">Cancel</asp:LinkButton></td>
                </tr>
            </table>
        </div>
</div>
        </div>

    <asp:repeater runat="server" ID="repeaterResults" Visible="false">
        <HeaderTemplate>
            <div class="title">
                Uploaded files in the target folder:</div>
        </HeaderTemplate>
        <ItemTemplate>
            <%#HttpUtility.HtmlEncode(Convert.ToString(DataBinder.Eval(container.DataItem, "FileName")))%>
            <%#DataBinder.Eval(container.DataItem, "ContentLength").ToString() & " bytes"%>
            <br />
        </ItemTemplate>
    </asp:repeater>
    <asp:Label runat="server" ID="labelNoInvalidResults1" Visible="False" Style="color: green;">No invalid files</asp:Label>
    <asp:repeater runat="server" ID="repeaterInvalidResults1" Visible="false">
        <HeaderTemplate>
            Invalid files:<br>
        </HeaderTemplate>
        <ItemTemplate>
            File:
            <%#HttpUtility.HtmlEncode(Convert.ToString(DataBinder.Eval(container.DataItem, "FileName")))%>
            <br />
            File Size:
            <%#DataBinder.Eval(container.DataItem, "ContentLength").ToString() & " bytes"%>
            <br />
            Mime-type:
            <%#HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "ContentType").ToString())%>
            <br />
            <br />
        </ItemTemplate>
    </asp:repeater>

    </form>
</body>
</html>
