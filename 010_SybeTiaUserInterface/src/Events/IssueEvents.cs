/*
 * Holds the state and event handlers of the new support issue form. Text and selection handlers
 * normalise input and write it into the static NewPendingIssue. On submit, NewIssueForm_Verify
 * checks every field, shows tagged error labels in each field's stack panel, copies the valid
 * contact fields into DefaultIssue and saves DefaultIssue as JSON under the PendingIssue registry
 * key, which seeds DefaultIssue at the next start. A valid issue is sent to the Support section,
 * and the form is then refilled from DefaultIssue.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.UserInterface.Models;
using Newtonsoft.Json;
using System.ComponentModel.DataAnnotations;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using TextBox = System.Windows.Forms.TextBox;

namespace SybeTia.UserInterface.Events
{
    public static class IssueEvents
    {
        /// <summary>
        /// Remembered form data, read from the PendingIssue registry key or a blank issue when that
        /// read yields null; NewIssueForm_Verify copies valid requester name, email and phone into
        /// it and writes it back.
        /// </summary>
        public static Issue DefaultIssue = RegManager.GetPropValue<Issue>(MCRegKey_e.PendingIssue) ?? GetCleanedIssue(true);
        /// <summary>
        /// The issue being edited, built from DefaultIssue; it is declared after DefaultIssue, so
        /// static initialisation in textual order has already set that field when this runs.
        /// </summary>
        private static Issue NewPendingIssue = ObjectHelper.GetConvertedObject<Issue>(DefaultIssue) ?? GetCleanedIssue(true);
        private static BitmapImage[] newIssueICO = [
            new BitmapImage(new Uri("pack://application:,,,/SybeTia.UserInterface;component/Resources/pane_support_issue_add.png")),
            new BitmapImage(new Uri("pack://application:,,,/SybeTia.UserInterface;component/Resources/pane_support_issue_add_hover.png")),
        ];

        #region Events

        /// <summary>
        /// Envia a solicitação de chamado
        /// </summary>
        public static async void OnNewNewIssueForm_Submit(object sender, EventArgs e)
        {
            // The button stays disabled for the whole handler and is enabled again at its end,
            // whether or not the form passed.
            UIStaticFunctions.MainInstance.btnSupportNewIssueForm_Submit.IsEnabled = false;
            
            // Hidden first, so a failed validation leaves no processing note from an earlier
            // submit.
            UIStaticFunctions.MainInstance.tbSupportNewIssueFormNotes_Status.Visibility = Visibility.Collapsed;
            if (NewIssueForm_Verify())
            {
                UIStaticFunctions.MainInstance.tbSupportNewIssueFormNotes_Status.Visibility = Visibility.Visible;
                UIStaticFunctions.MainInstance.tbSupportNewIssueFormNotes_Status.BorderBrush = new SolidColorBrush(Colors.CadetBlue);
                UIStaticFunctions.MainInstance.tbSupportNewIssueFormNotes_Status.Background = new SolidColorBrush(Colors.LightBlue);
                if (UIStaticFunctions.MainInstance.tbSupportNewIssueFormNotes_Status.Child is TextBlock newNotes)
                {
                    // The processing note is prefixed with the current local date and time.
                    newNotes.Text = $"({DateTime.Now}) {CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM_ONSUBMIT.NEW_ISSUE_PROCESSING_NOTIFICATION_DESCRIPTION}";
                }

                //Solicita em Secundário
                MCContext.APPINSTANCE.CLIENT.DataController.SendSectionInformation(Sections_e.Support, new MCIssueCreateRequest
                {
                    requestedIssue = NewPendingIssue
                });

                NewPendingIssue = ObjectHelper.MergeDataToTarget(GetCleanedIssue(), NewPendingIssue);

                DefaultIssue = ObjectHelper.MergeDataToTarget(GetCleanedIssue(), DefaultIssue);

                // NewPendingIssue is reassigned to the issue built from DefaultIssue, so the title
                // and description echoed into the form below come from DefaultIssue; only the
                // product selection is cleared outright.
                NewPendingIssue = GetCleanedIssue();

                //Limpa visão
                UIStaticFunctions.MainInstance.tbSupportNewIssueForm_Title.Text = NewPendingIssue.Title;
                
                UIStaticFunctions.MainInstance.lbSupportNewIssueForm_Product.SelectedItem = null;

                UIStaticFunctions.MainInstance.tbSupportNewIssueForm_Description.Text = NewPendingIssue.Description;
            }

            UIStaticFunctions.MainInstance.btnSupportNewIssueForm_Submit.IsEnabled = true;
        }

        /// <summary>
        /// With forceClean a blank issue is built with empty strings and UNDEFINED_0 as product;
        /// otherwise the result comes from DefaultIssue, falling back to the blank issue when
        /// conversion returns null. Any exception is logged through the client logger when an app
        /// instance exists and answered with the blank issue, so no path returns null.
        /// </summary>
        public static Issue GetCleanedIssue(bool forceClean = false)
        {
            try
            {
                return forceClean ? new()
                {
                    Description = "",
                    PhoneContact = "",
                    RelatedProduct = CLib.Const.Products_e.UNDEFINED_0,
                    RequesterName = "",
                    Title = "",
                } : ObjectHelper.GetConvertedObject<Issue>(DefaultIssue) ?? GetCleanedIssue(true);
            }
            catch (Exception e)
            {
                MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log()
                {
                    Category = CLib.Const.LogCategory_e.Error,
                    Name = "MCUI-ISSUEEVENTS-CLEANISSUE",
                    Value = e.Message
                });
                return GetCleanedIssue(forceClean: true);
            }
        }

        /// <summary>
        /// The Support_Issue_Error tag is what lets ClearStackPanelErrorsAndInfo find and remove
        /// this label on the next check.
        /// </summary>
        private static Label GetErrorLabel(string message)
        {
            Label errorLabel = new Label();
            errorLabel.Foreground = Brushes.IndianRed;
            errorLabel.FontSize = UIDesignOptions.SUPPORT_ISSUE_FIELD_NOTE_FONTSIZE;
            errorLabel.Content = message;
            errorLabel.Tag = new MCUIControlTag()
            {
                ActionType = EventActionType_e.Support_Issue_Error,
            };

            return errorLabel;
        }

        /// <summary>
        /// Verifica se os dados inseridos no formulário estão corretos.
        /// </summary>
        /// <returns>Se TRUE está válido, caso contrário renderiza os avisos no Form</returns>
        public static bool NewIssueForm_Verify()
        {
            // Every field is checked even after an earlier failure, so all errors show at once;
            // each panel is cleared before its check, so repeated submits do not stack messages.
            bool formIsValid = true;
            ClearStackPanelErrorsAndInfo(UIStaticFunctions.MainInstance.stckSupportNewIssueForm_Description);
            // Properties are looked up by name string, so renaming a property of Issue makes
            // GetProperty return null and IsFieldValid report that field as invalid.
            if (!IsFieldValid(typeof(Issue).GetProperty("Description"), NewPendingIssue.Description))
            {
                formIsValid = false;
                UIStaticFunctions.MainInstance.stckSupportNewIssueForm_Description.Children.Add(GetErrorLabel(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM.DESCRIPTION_INVALID));
            }

            ClearStackPanelErrorsAndInfo(UIStaticFunctions.MainInstance.stckSupportNewIssueForm_Title);
            if (!IsFieldValid(typeof(Issue).GetProperty("Title"), NewPendingIssue.Title))
            {
                formIsValid = false;
                UIStaticFunctions.MainInstance.stckSupportNewIssueForm_Title.Children.Add(GetErrorLabel(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM.TITLE_ERROR));
            }
            
            ClearStackPanelErrorsAndInfo(UIStaticFunctions.MainInstance.stckSupportNewIssueForm_RequesterName);
            if (!IsFieldValid(typeof(Issue).GetProperty("RequesterName"), NewPendingIssue.RequesterName))
            {
                formIsValid = false;
                UIStaticFunctions.MainInstance.stckSupportNewIssueForm_RequesterName.Children.Add(GetErrorLabel(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM.REQUESTER_NAME_INVALID));
            }
            else
            {
                // Only valid values are copied into DefaultIssue, which is what gets saved for the
                // next issue.
                DefaultIssue.RequesterName = NewPendingIssue.RequesterName;
            }

            ClearStackPanelErrorsAndInfo(UIStaticFunctions.MainInstance.stckSupportNewIssueForm_Product);
            // UNDEFINED_0 is never accepted, and NotListed also needs the custom name held in
            // RelatedProductName.
            if (NewPendingIssue.RelatedProduct == Products_e.UNDEFINED_0 || (NewPendingIssue.RelatedProduct == Products_e.NotListed && NewPendingIssue.RelatedProductName == string.Empty))
            {
                formIsValid = false;
                UIStaticFunctions.MainInstance.stckSupportNewIssueForm_Product.Children.Add(GetErrorLabel(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM.PRODUCT_INVALID));
            }

            ClearStackPanelErrorsAndInfo(UIStaticFunctions.MainInstance.stckSupportNewIssueForm_EmailContact);
            // An empty email becomes null, which makes it optional: the check below is skipped and
            // null is copied into DefaultIssue.
            if (NewPendingIssue.EmailContact == string.Empty)
            {
                NewPendingIssue.EmailContact = null;
            }

            if (NewPendingIssue.EmailContact != null && !IsFieldValid(typeof(Issue).GetProperty("EmailContact"), NewPendingIssue.EmailContact))
            {
                formIsValid = false;
                UIStaticFunctions.MainInstance.stckSupportNewIssueForm_EmailContact.Children.Add(GetErrorLabel(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM.EMAIL_CONTACT_INVALID));
            }
            else
            {
                DefaultIssue.EmailContact = NewPendingIssue.EmailContact;
            }

            ClearStackPanelErrorsAndInfo(UIStaticFunctions.MainInstance.stckSupportNewIssueForm_PhoneContact);
            // Rebuilds PhoneContact from the current country code selection and number box before
            // checking; that handler ignores its arguments, so passing null is fine.
            NewIssueForm_PhoneContact_Changed(UIStaticFunctions.MainInstance.tbSupportNewIssueForm_PhoneContact_Number, null);
            // The combined string is split back into a country code (Key) and a number (Value) for
            // the validator.
            var phoneVerification = PhoneNumberValidator.GetNumberCodeByString(NewPendingIssue.PhoneContact);

            var phoneResult = PhoneNumberValidator.VerifyPhoneNumber(phoneVerification.Key, phoneVerification.Value);
            if (phoneResult.IsValid)
            {
                // The issue keeps the validator's treated number, while DefaultIssue keeps the
                // string rebuilt from code and number.
                NewPendingIssue.PhoneContact = phoneResult.TreatedPhoneNumber;
                DefaultIssue.PhoneContact = PhoneNumberValidator.GetStringByNumber(phoneVerification.Key, phoneVerification.Value);
            }
            else
            {
                formIsValid = false;
                // Unlike the other fields, the error text here comes from the validator's message,
                // not from the locale table.
                UIStaticFunctions.MainInstance.stckSupportNewIssueForm_PhoneContact.Children.Add(GetErrorLabel(phoneResult.Message));
            }

            if (formIsValid)
            {
                // DefaultIssue is saved as JSON only when every field passed.
                RegManager.SetPropValue(MCRegKey_e.PendingIssue, JsonConvert.SerializeObject(DefaultIssue));
                // When the phone string splits on spaces into exactly two parts, the second part
                // is reformatted with FormatPhoneNumber; any other shape stays as the validator
                // returned it.
                var splitter = NewPendingIssue.PhoneContact.Split(" ");
                if (splitter.Length == 2)
                {
                    NewPendingIssue.PhoneContact = $"{splitter[0]} {PhoneNumberValidator.FormatPhoneNumber(splitter[1], 3)}";
                }
            }    
            return formIsValid;
        }

        /// <summary>
        /// Verifica se campo está válido por parâmetros;
        /// </summary>
        public static bool IsFieldValid(PropertyInfo propertyInfo, object value)
        {
            // A missing property, such as one not found by GetProperty, or a null value counts as
            // invalid.
            if (propertyInfo == null || value == null) return false;

            bool Valid = true;
            // Checks are combined with AND, so one failing attribute decides the result; a
            // property without these attributes, or a non-string value, passes. Example:
            // MaxLength(100) with 120 characters gives 100 < 120, so false; MinLength(5) with
            // "abc" gives 5 > 3, so false.
            foreach (var attribute in propertyInfo.GetCustomAttributes())
            {
                //MAXLENGTH
                if (attribute is MaxLengthAttribute MaxLengthSet)
                {
                    if (value is string StringType)
                    {
                        Valid = Valid && !(MaxLengthSet.Length < StringType.Length);
                    }
                }

                //MINLENGTH
                if (attribute is MinLengthAttribute MinLengthSet)
                {
                    if (value is string StringType)
                    {
                        Valid = Valid && !(MinLengthSet.Length > StringType.Length);
                    }
                }

                //EMAIL
                if (attribute is CLib.Models.EmailAddress)
                {
                    if (value is string StringType)
                    {
                        Valid = Valid && EmailPreValidator.IsValidEmail(StringType);
                    }
                }
            }

            return Valid;
        }

        /// <summary>
        /// Atualiza o Model de acordo com a seleção no Combo de Produtos
        /// </summary>
        public static void NewIssueForm_Product_Changed(object sender, EventArgs e)
        {
            // TextBox is the Windows Forms type through the alias at the top, so only such a text
            // box matches; its text becomes the custom product name while NotListed is selected
            // and is cleared otherwise.
            if (sender is TextBox newCustomNameProd)
            {
                if(NewPendingIssue.RelatedProduct == CLib.Const.Products_e.NotListed)
                    NewPendingIssue.RelatedProductName = newCustomNameProd.Text;
                else
                    NewPendingIssue.RelatedProductName = string.Empty;

                return;
            }
            // The chosen item must be a Grid tagged with Support_Issue_ChangeSelectedProduct and a
            // Products_e value, which is the shape Support.GetView and GetVerticalView build.
            if (sender is System.Windows.Controls.Primitives.Selector newProductSelected)
            {
                if (newProductSelected.SelectedItem is Grid SelectedOption)
                {
                    if (SelectedOption.Tag is MCUIControlTag TagInfo)
                    {
                        if (TagInfo.ActionType == CCLib.Const.EventActionType_e.Support_Issue_ChangeSelectedProduct)
                        {
                            if (TagInfo.Data is CLib.Const.Products_e relatedProduct)
                            {
                                NewPendingIssue.RelatedProduct = relatedProduct;
                                // The extra panel appears for any product in the stored
                                // NOTLISTEDPRODUCTS content; its custom name box is shown only
                                // when the product is NotListed itself.
                                UIStaticFunctions.MainInstance.stckSupportNewIssueForm_NotListedPanel.Visibility = CCLib.Storage.StorageManager.Instance.NOTLISTEDPRODUCTS.Content.Any(p => p.Product == relatedProduct) ? Visibility.Visible : Visibility.Collapsed;
                                UIStaticFunctions.MainInstance.tbSupportNewIssueForm_NotListed_CustomName.Visible = UIStaticFunctions.MainInstance.stckSupportNewIssueForm_NotListedPanel.Visibility == Visibility.Visible && relatedProduct == CLib.Const.Products_e.NotListed;
                            }
                        }
                    }
                }
            }

           
        }

        /// <summary>
        /// Atualiza o Model de acordo com a seleção no Textbox do Titulo
        /// </summary>
        public static void NewIssueForm_Title_Changed(object sender, EventArgs e)
        {
            if (sender is TextBox newTitle)
            {
                // \s{2,} collapses each run of two or more whitespace characters, tabs and line
                // breaks included, into one space: "a \t b" becomes "a b". A single tab or line
                // break stays as it is.
                NewPendingIssue.Title = Regex.Replace(newTitle.Text, @"\s{2,}", " ");
            }
        }

        /// <summary>
        /// Atualiza o Model de acordo com a seleção no Textbox do NOme do Solicitante
        /// </summary>
        public static void NewIssueForm_RequerName_Changed(object sender, EventArgs e)
        {
            if (sender is TextBox newRequesterName)
            {
                // After lowercasing and collapsing whitespace, the loop below upper-cases the
                // first character of each space-separated word: "first   LAST" becomes "First
                // Last".
                NewPendingIssue.RequesterName = Regex.Replace(newRequesterName.Text.ToLower(), @"\s{2,}", " ");

                //formatação do nome do Solicitante para ficar Nome Sobrenome, caso venha em caixa baixa.
                var ListOfRequesterNames = NewPendingIssue.RequesterName.Split(" ");
                var ListOfFormattedRequesterNames = new string[ListOfRequesterNames.Length];
                for (int i = 0; ListOfRequesterNames.Length > i; i++)
                {
                    // An empty word, for example from a leading space, leaves its array slot null;
                    // string.Join writes null as empty, so " first" becomes " First".
                    var iIsThisString = ListOfRequesterNames[i];
                    for (int x = 0; iIsThisString.Length > x; x++)
                        if (x == 0)
                            ListOfFormattedRequesterNames[i] += iIsThisString[x].ToString().ToUpper();
                        else
                            ListOfFormattedRequesterNames[i] += iIsThisString[x];
                }
                NewPendingIssue.RequesterName = string.Join(" ", ListOfFormattedRequesterNames);
            }
        }

        /// <summary>
        /// Limpa erros em um Stacppane por Tag;
        /// </summary>
        internal static void ClearStackPanelErrorsAndInfo(StackPanel TargetStackPanel)
        {
            // Indices are gathered first because removing from Children while enumerating it would
            // break the loop.
            var ListOfIndexToBeRemoved = new List<int>();
            foreach (var StackPannelChildren in TargetStackPanel.Children.OfType<FrameworkElement>())
            {
                if (StackPannelChildren.Tag is MCUIControlTag TagInfo)
                {
                    if (TagInfo.ActionType == EventActionType_e.Support_Issue_Error || TagInfo.ActionType == EventActionType_e.Support_Issue_Info)
                    {
                        int IndexOfObjectByChild = TargetStackPanel.Children.IndexOf(StackPannelChildren);

                        ListOfIndexToBeRemoved.Add(IndexOfObjectByChild);
                    }
                }
            }
            if (ListOfIndexToBeRemoved.Count > 0)
            {
                ListOfIndexToBeRemoved.OrderDescending();
                // The indices were collected in child order, so walking the list from its end
                // removes the highest index first and keeps the lower ones valid.
                for (int i = ListOfIndexToBeRemoved.Count - 1; i >= 0; i--)
                {
                    TargetStackPanel.Children.RemoveAt(ListOfIndexToBeRemoved[i]);
                }
            }
        }

        /// <summary>
        /// Atualiza o Model de acordo com a seleção no Textbox da Descrição
        /// </summary>
        public static void NewIssueForm_Descrition_Changed(object sender, EventArgs e)
        {
            if (sender is TextBox newDescriptionText)
            {
                // Same whitespace collapsing as the title.
                NewPendingIssue.Description = Regex.Replace(newDescriptionText.Text, @"\s{2,}", " ");
            }
        }

        /// <summary>
        /// Atualiza o Model de acordo com a seleção no Textbox de Telefone
        /// </summary>
        public static void NewIssueForm_PhoneContact_Changed(object sender, EventArgs e)
        {
            // The sender is not used: the country code always comes from the combo box and the
            // number from its text box, which lets NewIssueForm_Verify call this directly. Without
            // a matching Label tag, PhoneContact keeps its old value.
            if (UIStaticFunctions.MainInstance.cbSupportNewIssueForm_PhoneContact_CountryCode.SelectedItem is Label phoneCodeLabel)
            {
                if (phoneCodeLabel.Tag is MCUIControlTag tag)
                {
                    if (tag.Data is CLib.Const.CountryCallingCodes_e phoneCodeEnum)
                    {
                        if (tag.ActionType == CCLib.Const.EventActionType_e.Support_Issue_CountryCode)
                        {
                            NewPendingIssue.PhoneContact = PhoneNumberValidator.GetStringByNumber(phoneCodeEnum, UIStaticFunctions.MainInstance.tbSupportNewIssueForm_PhoneContact_Number.Text);
                        }
                    }
                }
            }

            
        }

        /// <summary>
        /// Atualiza o Model de acordo com a seleço no Textbox de Email
        /// </summary>
        public static void NewIssueForm_EmailContact_Changed(object sender, EventArgs e)
        {
            if (sender is TextBox newEmailText)
            {
                // Every space is removed, and an empty result becomes null so the email counts as
                // not given.
                NewPendingIssue.EmailContact = newEmailText.Text.Replace(" ", "");
                if (NewPendingIssue.EmailContact == string.Empty)
                {
                    NewPendingIssue.EmailContact = null;
                }
            }
        }

        /// <summary>
        /// Atualiza o Model de acordo com a seleção no Textbox da Ação Solicitada
        /// </summary>
        public static void NewIssueForm_ActionRequested_Changed(object sender, EventArgs e)
        {
            if (sender is TextBox newActionRequestedText)
            {
                // A single Replace pass turns each pair of spaces into one, so four spaces become
                // two and three also become two.
                NewPendingIssue.ActionRequested = newActionRequestedText.Text.Replace("  ", " ");
            }
        }
        #endregion
    }
}
