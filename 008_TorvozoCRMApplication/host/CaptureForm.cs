// The host's sale capture for an order handed over by the order sheet (edit operations): each line
// sells a product (one ticket per unit) into the captured order.
using System;
using System.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Services;

namespace Torvozo.CashDeskHost
{
    /// <summary>
    /// Adds operations to the login's captured order, one Add at a time, and ends the capture when
    /// closed.
    /// </summary>
    internal class CaptureForm : Form
    {
        private readonly LoginView _login;
        private readonly TextBox _product = new TextBox { Left = 110, Top = 40, Width = 200, Text = "Day pass" };
        private readonly ComboBox _type = new ComboBox { Left = 110, Top = 70, Width = 200, DropDownStyle = ComboBoxStyle.DropDownList };
        /// <summary>
        /// Keeps the control's default Maximum, so a quantity runs from 1 to 100.
        /// </summary>
        private readonly NumericUpDown _quantity = new NumericUpDown { Left = 110, Top = 100, Width = 80, Minimum = 1, Value = 1 };
        private readonly NumericUpDown _price = new NumericUpDown { Left = 110, Top = 130, Width = 80, DecimalPlaces = 2, Maximum = 100000, Value = 10 };
        /// <summary>
        /// Default bounds apply here too: 0 to 100, with one decimal.
        /// </summary>
        private readonly NumericUpDown _taxRate = new NumericUpDown { Left = 110, Top = 160, Width = 80, DecimalPlaces = 1, Value = 20 };
        private readonly ListBox _lines = new ListBox { Left = 12, Top = 225, Width = 400, Height = 90 };

        public CaptureForm(LoginView login)
        {
            _login = login;
            // With no captured order the title shows a question mark, and the form still opens.
            OrderView order = OrderServiceManager.MyInstance.GetCapturedOrder(login);
            Text = "Capture of " + (order == null ? "?" : order.StringRepresentation);
            ClientSize = new System.Drawing.Size(430, 360);
            // The items are enum values, which lets Add_Click cast SelectedItem straight back.
            _type.Items.AddRange(new object[] { OrderOperationProductTypeEnum.TicketProduct, OrderOperationProductTypeEnum.Package, OrderOperationProductTypeEnum.Merchandise });
            _type.SelectedIndex = 0;
            string[] labels = { "Product:", "Type:", "Quantity:", "Unit price:", "Tax rate %:" };
            for (int i = 0; i < labels.Length; i++)
            {
                // Labels sit three pixels below their fields: for i = 2, "Quantity:" is at 103,
                // beside the field at 100.
                Controls.Add(new Label { Text = labels[i], Left = 12, Top = 43 + 30 * i, AutoSize = true });
            }
            Button add = new Button { Text = "Add", Left = 110, Top = 192 };
            add.Click += Add_Click;
            Button done = new Button { Text = "Done", Left = 330, Top = 322, DialogResult = DialogResult.OK };
            Controls.AddRange(new Control[] { _product, _type, _quantity, _price, _taxRate, add, _lines, done });
            AcceptButton = done;
            // Closing by Done, by the window's close button or any other way ends the capture
            // alike.
            FormClosed += delegate { OrderServiceManager.MyInstance.EndCapture(_login); };
        }

        private void Add_Click(object sender, EventArgs e)
        {
            OrderOperationView operation = new OrderOperationView();
            operation.StringRepresentation = _product.Text;
            operation.ProductType = (OrderOperationProductTypeEnum)_type.SelectedItem;
            // Typed first copies the typed text into each field, so an entry not yet validated is
            // still taken.
            operation.Quantity = Typed(_quantity);
            operation.UnitPrice = Typed(_price);
            operation.TaxRate = Typed(_taxRate);
            operation.CurrencyId = CurrencyServiceManager.MyInstance.GetMainCurrency().Id;
            // Typed has already set _quantity.Value, so the count passed here comes from the same
            // typed quantity.
            ValidationView result = OrderServiceManager.MyInstance.AddCapturedOperation(_login, operation, (int)_quantity.Value);
            // The line is listed only when the service accepts it; a refused operation shows the
            // service's message instead.
            if (result.Value)
            {
                _lines.Items.Add(operation.Quantity + " x " + operation.StringRepresentation + " @ " + operation.UnitPrice);
            }
            else
            {
                MessageBox.Show(result.Message, Text);
            }
        }

        /// <summary>The number typed in the field: its Value takes the text typed only once the field
        /// validates it, so the text is taken here, within the field's bounds.</summary>
        private static decimal Typed(NumericUpDown field)
        {
            decimal typed;
            if (decimal.TryParse(field.Text, out typed))
            {
                // Clamped to the bounds: 150 typed in the quantity becomes 100; text that is no
                // number leaves Value as it was.
                field.Value = Math.Max(field.Minimum, Math.Min(field.Maximum, typed));
            }
            return field.Value;
        }
    }
}
