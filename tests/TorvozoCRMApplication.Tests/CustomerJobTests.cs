// One test per customer, letter and label job of part 008, through the window managers, sheets and
// controls as the host drives them.
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Xunit;

namespace Torvozo.CRMApplication.Tests
{
    /// <summary>
    /// Each test works as the admin login against the services and drives the windows as the host
    /// does. A TestHost in a using block collects messages and window titles. The handlers given to
    /// its Then answer the windows the next action opens, one each in the order given, and return
    /// that window's DialogResult.
    /// </summary>
    public class CustomerJobTests
    {
        /// <summary>
        /// xUnit makes a new instance per test, so each test logs in afresh.
        /// </summary>
        private readonly LoginView _admin = TestHost.Login("admin");

        private B2CCustomerPropertySheetWindowManager OpenCustomer(string id)
        {
            // Opens the customer's property sheet by id; the two flags stay false at every call.
            return new B2CCustomerPropertySheetWindowManager(_admin, id, false, false);
        }

        [Fact]
        public void CustomerPad_CreatesACustomer_OnceItsMandatoryNameIsGiven()
        {
            using (TestHost host = new TestHost())
            using (B2CCustomerObjectPadWindowManager pad = new B2CCustomerObjectPadWindowManager(_admin, false))
            {
                host.Then(e =>
                {
                    // Before a name is given, the pad refuses to finish and reports the missing
                    // mandatory data, which is checked in host.Messages at the end.
                    Assert.False(e.WindowManager.FinishProcess());
                    TestHost.Field<TextBox>(e.Control, "textBoxName").Text = "Mandatory";
                    TestHost.Field<TextBox>(e.Control, "textBoxEMail").Text = "m@example.org";
                    return DialogResult.OK;
                });
                // CreateObject shows the pad, runs the handler above, and returns the new
                // customer's id as an object.
                object id = pad.CreateObject(typeof(B2CCustomer));

                // The customer is read back from the service, not the form, to show the data was
                // stored.
                B2CCustomerView saved = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_admin, (string)id);
                Assert.Equal("Mandatory", saved.LastName);
                Assert.Equal("m@example.org", saved.EMail);
                Assert.Contains(host.Messages, m => m.Contains("Mandatory data"));
            }
        }

        [Fact]
        public void CustomerList_FromTheHost_ShowsTheServersCustomers()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Listed");
            using (B2CCustomerListWindowManager list = Torvozo.CashDeskHost.HostForm.CustomerList(_admin))
            using (ListBox shown = (ListBox)list.GetContentControl())
            {
                // The ListBox items are matched by their text against the customer's
                // StringRepresentation.
                Assert.Contains(shown.Items.Cast<object>(), i => i.ToString() == customer.StringRepresentation);
            }
        }

        [Fact]
        public void CustomerSheet_ShowsTheOrderHistoryAndTheFamilyReports()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "History");
            OrderView order = TestHost.NewOrderWithOperations(_admin, customer.Id, 11m);
            FamilyView family = FamilyServiceManager.MyInstance.CreateNewFamily(_admin, "Historians");
            B2CCustomerView relative = TestHost.NewCustomer(_admin, "Relative");
            // Both customers join the family with bond CHILD and are saved, so the family report
            // expects two rows.
            foreach (B2CCustomerView member in new[] { customer, relative })
            {
                member.FamilyId = family.Id;
                member.FiliationBondId = "CHILD";
                B2CCustomerServiceManager.MyInstance.UpdateObject(_admin, member);
            }
            using (TestHost host = new TestHost())
            using (B2CCustomerPropertySheetWindowManager window = OpenCustomer(customer.Id))
            {
                PropertySheetB2CCustomer sheet = (PropertySheetB2CCustomer)window.PropertySheetControl;
                Assert.Equal("CHILD", sheet.B2CCustomer.FiliationBondId);
                TabControl tabs = TestHost.Field<TabControl>(sheet, "tabControl");
                // The tab pages load their reports in the private tabControl_Selecting handler. It
                // is called through reflection with a Selecting event for the order history page,
                // rather than by switching tabs.
                TestHost.Call(sheet, "tabControl_Selecting", tabs, new TabControlCancelEventArgs(TestHost.Field<TabPage>(sheet, "tabPageOrderHistory"), 0, false, TabControlAction.Selecting));

                ReportViewerControl history = TestHost.Field<ReportViewerControl>(sheet, "controlReportViewerOrderHistory");
                Assert.Equal(order.InternalReference, history.ReportDocument.Data.Rows[0]["Order"]);

                // The same handler, run for the family page, fills its report from the two members
                // above.
                TestHost.Call(sheet, "tabControl_Selecting", tabs, new TabControlCancelEventArgs(TestHost.Field<TabPage>(sheet, "tabPageFamily"), 0, false, TabControlAction.Selecting));
                ReportViewerControl familyReport = TestHost.Field<ReportViewerControl>(sheet, "controlReportViewerFamily");
                Assert.Equal("Family Historians", familyReport.ReportDocument.SummaryInfo.ReportTitle);
                Assert.Equal(2, familyReport.ReportDocument.Data.Rows.Count);
            }
        }

        [Fact]
        public void CustomerSheet_TakesAPhotoFromTheCamera()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Photo");
            using (TestHost host = new TestHost())
            using (B2CCustomerPropertySheetWindowManager window = OpenCustomer(customer.Id))
            {
                PropertySheetB2CCustomer sheet = (PropertySheetB2CCustomer)window.PropertySheetControl;
                // The user takes the shot and accepts the photo window.
                EventHandler takeShot = null;
                takeShot = delegate
                {
                    // On each idle pass the handler looks for a visible SecondaryWindowForm
                    // holding a ControlPhoto; until one shows, it does nothing.
                    SecondaryWindowForm photoWindow = System.Windows.Forms.Application.OpenForms.OfType<SecondaryWindowForm>().FirstOrDefault(f => f.UserControl is Torvozo.PresentationLayer.ControlPhoto);
                    if (photoWindow != null && photoWindow.Visible)
                    {
                        // The handler is removed before capturing so the shot is taken once, even
                        // if more idle passes follow.
                        System.Windows.Forms.Application.Idle -= takeShot;
                        ((Torvozo.PresentationLayer.ControlPhoto)photoWindow.UserControl).Capture();
                        photoWindow.Accept();
                    }
                };
                System.Windows.Forms.Application.Idle += takeShot;
                // Should the window never be found, it is cancelled so that the test fails instead of waiting.
                using (Timer giveUp = new Timer { Interval = 15000 })
                {
                    giveUp.Tick += delegate { foreach (SecondaryWindowForm open in System.Windows.Forms.Application.OpenForms.OfType<SecondaryWindowForm>().ToArray()) open.Close(); };
                    giveUp.Start();
                    TestHost.Call(sheet, "buttonCapture_Click", null, EventArgs.Empty);
                }
                // The handler is removed again in case the photo window never showed and it is
                // still attached.
                System.Windows.Forms.Application.Idle -= takeShot;

                Assert.NotNull(sheet.B2CCustomer.Photo);
                // FinishProcess stores the sheet, so the photo is then found through the service.
                Assert.True(window.FinishProcess());
            }
            Assert.NotNull(((B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_admin, customer.Id)).Photo);
        }

        [Fact]
        public void CustomerLinks_AddAnExistingGroupAsParent_AndRemoveIt()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Child");
            // The group is created through the service for this customer before the sheet opens.
            B2CCustomerView group = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomerGroup(_admin, customer.Id);
            using (TestHost host = new TestHost())
            using (B2CCustomerPropertySheetWindowManager window = OpenCustomer(customer.Id))
            {
                PropertySheetB2CCustomer sheet = (PropertySheetB2CCustomer)window.PropertySheetControl;
                Form shown = TestHost.Show(sheet);
                TestHost.Field<TabControl>(sheet, "tabControl").SelectedTab = TestHost.Field<TabPage>(sheet, "tabPageGroups");
                System.Windows.Forms.Application.DoEvents();
                OneToNRelationB2CCustomerLinks parents = TestHost.Field<OneToNRelationB2CCustomerLinks>(sheet, "oneToNRelationB2CCustomerLinksParents");
                // The first window opened by the add action is a list, whose third item is chosen.
                // The second is an object pad, where the group's id is selected.
                host.Then(e =>
                {
                    Torvozo.Application.ListWindowManager choice = (Torvozo.Application.ListWindowManager)e.WindowManager;
                    choice.SelectedItems = new[] { choice.Items[2] };
                    return DialogResult.OK;
                });
                host.Then(e =>
                {
                    ((Torvozo.Application.ObjectPadWindowManager)e.WindowManager).SelectedIds = new object[] { group.Id };
                    return DialogResult.OK;
                });
                parents.PerformAction(OneToNRelationCustomization.None);
                Assert.Contains(B2CCustomerLinkServiceManager.MyInstance.GetParents(_admin, new ShortView(customer.Id, null, null)), p => p.Id == group.Id);

                // After the row is selected in code, the list's private SelectedIndexChanged
                // handler is called through reflection, so the control has the row before Delete
                // acts on it.
                TestHost.Field<ListView>(parents, "listViewSelection").Items[0].Selected = true;
                TestHost.Call(parents, "listViewSelection_SelectedIndexChanged", null, EventArgs.Empty);
                parents.PerformAction(OneToNRelationCustomization.Delete);
                Assert.Empty(B2CCustomerLinkServiceManager.MyInstance.GetParents(_admin, new ShortView(customer.Id, null, null)));
                // The sheet is taken out of the form first, since disposing a form disposes its
                // child controls; the sheet is left to its window manager.
                shown.Controls.Remove(sheet);
                shown.Dispose();
            }
        }

        [Fact]
        public void FamilySheet_SavesTheFamilyName()
        {
            // The family starts with no name, so the first FinishProcess is refused; once a name
            // is typed, it succeeds and stores it.
            FamilyView family = FamilyServiceManager.MyInstance.CreateNewFamily(_admin, null);
            using (TestHost host = new TestHost())
            using (FamilyPropertySheetWindowManager window = new FamilyPropertySheetWindowManager(_admin, family.Id, false))
            {
                Assert.False(window.FinishProcess());
                TestHost.Field<TextBox>(window.PropertySheetControl, "textBoxName").Text = "Dupont family";
                Assert.True(window.FinishProcess());
            }
            Assert.Equal("Dupont family", ((FamilyView)FamilyServiceManager.MyInstance.GetFullView(_admin, family.Id)).Name);
        }

        [Fact]
        public void FastGroupWizard_MakesTheGroupAndItsMembers()
        {
            using (TestHost host = new TestHost())
            using (FastB2CCustomersAdditionalDataWindowManager wizard = new FastB2CCustomersAdditionalDataWindowManager(_admin, null))
            {
                Assert.True(wizard.ShowTheWindow());
                Torvozo.PresentationLayer.ControlGenericDisplayer groupStep = (Torvozo.PresentationLayer.ControlGenericDisplayer)wizard.AdditionalDataControl;
                // The first step edits the group through its generic manager; a MembersQuantity of
                // 2 makes the next step show two member editors.
                groupStep.Manager.SetValue("LastName", "Wizardgroup");
                groupStep.Manager.SetValue("MembersQuantity", "2");
                // Back is a flag of EnabledActions; masking it gives 0 on the first step.
                Assert.Equal(0, (int)(wizard.EnabledActions & Torvozo.PresentationLayer.EnabledActions4AdditionalDataWindowEnum.Back));
                wizard.GoToNext(false);

                Torvozo.PresentationLayer.ControlGenericSelector membersStep = (Torvozo.PresentationLayer.ControlGenericSelector)wizard.AdditionalDataControl;
                Assert.Equal(2, membersStep.Manager.ControlManagers.Count);
                membersStep.Manager.ControlManagers[0].SetValue("FirstName", "Léa");
                membersStep.Manager.ControlManagers[1].SetValue("FirstName", "Tom");
                Assert.True(wizard.FinishProcess(false));

                // SelectedFamilyId holds the created group's customer id, which
                // B2CCustomerServiceManager resolves.
                ShortView group = B2CCustomerServiceManager.MyInstance.GetShortView(_admin, wizard.SelectedFamilyId);
                Assert.Equal("Wizardgroup", group.StringRepresentation);
                // Members are sorted by name so the check does not depend on creation order. Each
                // shows as the group's last name followed by the first name, e.g. "Wizardgroup
                // Léa".
                string[] members = B2CCustomerLinkServiceManager.MyInstance.GetChildren(_admin, group).Select(m => m.StringRepresentation).OrderBy(m => m).ToArray();
                Assert.Equal(new[] { "Wizardgroup Léa", "Wizardgroup Tom" }, members);
            }
        }

        [Fact]
        public void FastGroupWizard_GroupAndMembersKeepTheirDataWhenOpenedAfterwards()
        {
            string groupId;
            using (TestHost host = new TestHost())
            using (FastB2CCustomersAdditionalDataWindowManager wizard = new FastB2CCustomersAdditionalDataWindowManager(_admin, null))
            {
                Assert.True(wizard.ShowTheWindow());
                Torvozo.PresentationLayer.ControlGenericDisplayer groupStep = (Torvozo.PresentationLayer.ControlGenericDisplayer)wizard.AdditionalDataControl;
                groupStep.Manager.SetValue("LastName", "Dupont");
                groupStep.Manager.SetValue("Town", "Lyon");
                // No MembersQuantity is set here; only the first member editor is filled, and
                // Single below expects exactly one member.
                wizard.GoToNext(false);
                ((Torvozo.PresentationLayer.ControlGenericSelector)wizard.AdditionalDataControl).Manager.ControlManagers[0].SetValue("FirstName", "Jean");
                Assert.True(wizard.FinishProcess(false));
                groupId = wizard.SelectedFamilyId;
            }
            string memberId = B2CCustomerLinkServiceManager.MyInstance.GetChildren(_admin, new ShortView(groupId, null, null)).Single().Id;
            // Each record is opened and accepted unchanged; the checks after the loop show this
            // save leaves the wizard's name, town and member name as they were.
            foreach (string id in new[] { groupId, memberId })
            {
                // Opened and accepted without an edit, as the user does from the pads.
                using (TestHost host = new TestHost())
                using (B2CCustomerPropertySheetWindowManager window = OpenCustomer(id))
                {
                    Assert.True(window.FinishProcess());
                }
            }
            B2CCustomerView group = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_admin, groupId);
            Assert.Equal("Dupont", group.StringRepresentation);
            Assert.Equal("Lyon", group.Town);
            Assert.Equal("Dupont Jean", B2CCustomerServiceManager.MyInstance.GetShortView(_admin, memberId).StringRepresentation);
        }

        /// <summary>Does the job on the cards of the customer's sheet, shown on its cards tab.</summary>
        private void WithCards(string customerId, Action<TestHost, OneToNRelationCards> job)
        {
            using (TestHost host = new TestHost())
            using (B2CCustomerPropertySheetWindowManager window = OpenCustomer(customerId))
            {
                PropertySheetB2CCustomer sheet = (PropertySheetB2CCustomer)window.PropertySheetControl;
                Form shown = TestHost.Show(sheet);
                TestHost.Field<TabControl>(sheet, "tabControl").SelectedTab = TestHost.Field<TabPage>(sheet, "tabPageCards");
                System.Windows.Forms.Application.DoEvents();
                job(host, TestHost.Field<OneToNRelationCards>(sheet, "oneToNRelationCards"));
                shown.Controls.Remove(sheet);
                shown.Dispose();
            }
        }

        [Fact]
        public void CardEditor_CreatesACardWithItsContract_AndBlocksIt()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Cardholder");
            WithCards(customer.Id, (host, cards) =>
            {
                host.Then(e =>
                {
                    ControlCard editor = (ControlCard)e.Control;
                    // The editor's OnLoad is invoked through reflection before it is accepted with
                    // the defaults; the new card gets contract type SEASON and contract SEASON/S1.
                    TestHost.Call(editor, "OnLoad", EventArgs.Empty);
                    return DialogResult.OK;
                });
                cards.PerformAction(OneToNRelationCustomization.None);
                CardView card = CardServiceManager.MyInstance.GetCards(_admin, customer.Id).Single();
                Assert.Equal("SEASON", card.ContractTypeId);
                Assert.Equal("SEASON/S1", card.ContractId);

                host.Then(e =>
                {
                    ControlCard editor = (ControlCard)e.Control;
                    TestHost.Call(editor, "OnLoad", EventArgs.Empty);
                    OneToOneRelation status = TestHost.Field<OneToOneRelation>(editor, "oneToOneStatus");
                    // The status relation's current object wraps an enum value. Its type is found
                    // by reflection, and the value named Blocked of that type is selected.
                    status.SelectedObject = new OneToOneRelationStruct(Enum.Parse(status.SelectedObject.GetType().GetProperty("RelatedObject").GetValue(status.SelectedObject).GetType(), "Blocked"), "Blocked");
                    return DialogResult.OK;
                });
                TestHost.Field<ListView>(cards, "listViewSelection").Items[0].Selected = true;
                cards.PerformAction(OneToNRelationCustomization.Open);
                // Two windows were recorded: the editor that created the card and the one that
                // opened it.
                Assert.Equal(2, host.WindowTitles.Count);
            });
            CardView blocked = CardServiceManager.MyInstance.GetCards(_admin, customer.Id).Single();
            Assert.Equal("LOST", blocked.BlockingReasonId);
        }

        [Fact]
        public void CardEditor_OffersTheContractsOfTheChosenType_AndShowsTheCardsDates()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Cardtypes");
            CardView card = CardServiceManager.MyInstance.CreateNewCard(_admin, customer.Id);
            card.ContractTypeId = "SEASON";
            card.ContractId = "SEASON/S1";
            card.DeliveryDate = new DateTime(2026, 3, 2);
            card.ValidityEndDate = new DateTime(2027, 3, 1);
            CardServiceManager.MyInstance.UpdateObject(_admin, card);
            WithCards(customer.Id, (host, cards) =>
            {
                host.Then(e =>
                {
                    ControlCard editor = (ControlCard)e.Control;
                    TestHost.Call(editor, "OnLoad", EventArgs.Empty);
                    Assert.Equal(card.DeliveryDate, TestHost.Field<DateTimePicker>(editor, "dateTimePickerDeliveryDate").Value);
                    Assert.Equal(card.ValidityEndDate, TestHost.Field<DateTimePicker>(editor, "dateTimePickerValidityEndDate").Value);
                    // Choosing type DAY reloads the contract list so only DAY/D1 is offered;
                    // accepting then stores DAY/D1 in place of SEASON/S1.
                    TestHost.Field<OneToOneRelation>(editor, "oneToOneContractType").SelectedObject = new OneToOneRelationStruct(new ShortView("DAY", null, null), null);
                    ComboBox contracts = TestHost.Field<ComboBox>(TestHost.Field<OneToOneRelation>(editor, "oneToOneContract"), "_comboBox");
                    Assert.Equal(new[] { "DAY/D1" }, contracts.Items.Cast<OneToOneRelationStruct>().Select(c => ((ShortView)c.RelatedObject).Id));
                    return DialogResult.OK;
                });
                TestHost.Field<ListView>(cards, "listViewSelection").Items[0].Selected = true;
                cards.PerformAction(OneToNRelationCustomization.Open);
            });
            Assert.Equal("DAY/D1", CardServiceManager.MyInstance.GetCards(_admin, customer.Id).Single().ContractId);
        }

        /// <summary>Accepts the cash desk's letter configuration with the settings given, as its window does.</summary>
        private static void Configure(Action<LetterConfigurationWindowManager> settings)
        {
            // Opens on the service's current letter configuration. IsLetterConfigurationValid is
            // what writes the window's settings into it, and only when they are valid, as the last
            // test shows.
            using (LetterConfigurationWindowManager window = new LetterConfigurationWindowManager(LetterServiceManager.MyInstance.GetLetterConfiguration()))
            {
                settings(window);
                Assert.Equal(LetterConfigurationValidityEnum.LetterConfigurationIsValid, window.IsLetterConfigurationValid());
            }
        }

        /// <summary>Produces the chosen document of the order from the letters and labels pad; the one file written.</summary>
        private string Produce(OrderView order, LetterLabelProducible chosen)
        {
            // Files in the out folder of the runtime folder are counted before and after, so
            // exactly one new file must appear; a folder not yet there counts as zero.
            string output = Path.Combine(TestHost.RuntimeFolder, "out");
            int before = Directory.Exists(output) ? Directory.GetFiles(output).Length : 0;
            using (TestHost host = new TestHost())
            using (LabelsOrderObjectPadWindowManager pad = new LabelsOrderObjectPadWindowManager(_admin))
            {
                Assert.Contains(pad.GetObjects(), o => o.Key.Equals(order.Id));
                host.Then(e =>
                {
                    Torvozo.Application.CheckListWindowManager choice = (Torvozo.Application.CheckListWindowManager)e.WindowManager;
                    // The choice window is answered with only the items whose related object is
                    // the chosen document.
                    choice.SelectedItems = choice.AvailableItems.Where(i => i.RelatedObject.Equals(chosen)).ToArray();
                    return DialogResult.OK;
                });
                pad.SelectedIds = new object[] { order.Id };
                pad.DialogResult = DialogResult.OK;
                // The order is selected and the pad is finished with OK, which produces the
                // document.
                pad.FinishProcess();
            }
            Assert.Equal(before + 1, Directory.GetFiles(output).Length);
            // The newest file by last write time is taken as the one produced.
            return Directory.GetFiles(output).OrderBy(f => File.GetLastWriteTime(f)).Last();
        }

        [Fact]
        public void LabelsPad_ProducesTheChosenLettersAndLabelsOfTheSelectedOrders()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Labelled");
            OrderView order = TestHost.NewOrderWithOperations(_admin, customer.Id, 4m);
            Configure(window =>
            {
                // The label job needs a label printer and a template; the default template is
                // used.
                window.ProduceLabel = true;
                window.LabelPrinter = "LabelPrinter";
                window.LabelTemplate = window.GetLabelDefaultTemplate();
            });
            string label = Produce(order, LetterLabelProducible.Labels);
            Assert.StartsWith("ReservationLabel", Path.GetFileName(label));
            Assert.Contains(order.InternalReference, File.ReadAllText(label));
        }

        [Fact]
        public void LabelsPad_ProducesALetterFromTheConfiguredTemplateOnItsPrinter()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Lettered");
            // The town is saved so that the template's {Town} placeholder has a value.
            customer.Town = "Annecy";
            B2CCustomerServiceManager.MyInstance.UpdateObject(_admin, customer);
            OrderView order = TestHost.NewOrderWithOperations(_admin, customer.Id, 4m);
            order.Status = OrderStatusEnum.Produced;
            order.DeliveryMode = OrderDeliveryModeEnum.ByPostal;
            OrderServiceManager.MyInstance.UpdateObject(_admin, order);
            string template = Path.GetTempFileName();
            // Placeholders are filled from the order and the customer, so "{Order} to {LastName}
            // in {Town}" becomes the internal reference followed by " to Lettered in Annecy".
            File.WriteAllText(template, "{Order} to {LastName} in {Town}");
            Configure(window =>
            {
                window.ProduceReservationLetter = true;
                window.LetterPrinter = "LetterPrinter";
                window.ReservationLetterTemplate = template;
            });
            string letter = Produce(order, LetterLabelProducible.DeliveryLetter);
            // The configuration lives in the letter service, so the letter job is switched off
            // again before the template file is deleted.
            Configure(window => window.ProduceReservationLetter = false);
            File.Delete(template);
            Assert.StartsWith("DeliveryLetter-LetterPrinter-", Path.GetFileName(letter));
            // The file name carries the printer's name; TrimEnd drops any trailing line break the
            // writer adds.
            Assert.Equal(order.InternalReference + " to Lettered in Annecy", File.ReadAllText(letter).TrimEnd());
        }

        [Fact]
        public void LetterConfiguration_RefusesAnUnknownPrinter_AndRollsTheConfigurationBack()
        {
            // A fresh view that is not yet stored, so its fields show whether a validity check
            // committed anything.
            LetterConfigurationView configuration = new LetterConfigurationView();
            using (TestHost host = new TestHost())
            using (LetterConfigurationWindowManager window = new LetterConfigurationWindowManager(configuration))
            {
                window.ProduceReservationLetter = true;
                window.LetterPrinter = "Nowhere";
                window.ReservationLetterTemplate = window.GetReservationLetterDefaultTemplate();

                // An unknown printer is refused, the view keeps its null printer and false letter
                // flag, and the message names the printer.
                Assert.Equal(LetterConfigurationValidityEnum.LetterPrinterIsNotValid, window.IsLetterConfigurationValid());
                Assert.Null(configuration.LetterPrinter);
                Assert.False(configuration.ProduceReservationLetter);
                Assert.Contains(host.Messages, m => m.Contains("Nowhere"));

                window.LetterPrinter = "LetterPrinter";
                window.ProduceNonconformityMail = true;
                // With the printer corrected, turning on the nonconformity mail without a template
                // fails on that template and still commits nothing.
                Assert.Equal(LetterConfigurationValidityEnum.NonconformityMailTemplateIsNotValid, window.IsLetterConfigurationValid());
                Assert.False(configuration.ProduceNonConformityMail);

                window.NonconformityMailTemplate = window.GetNonconformityMailDefaultTemplate();
                // With the default template every setting is valid, and the printer and the mail
                // flag reach the view together.
                Assert.Equal(LetterConfigurationValidityEnum.LetterConfigurationIsValid, window.IsLetterConfigurationValid());
                Assert.Equal("LetterPrinter", configuration.LetterPrinter);
                Assert.True(configuration.ProduceNonConformityMail);
            }
        }
    }
}
