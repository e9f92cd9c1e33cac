/*
 * Copies the choices made in the order sheet's one-to-one relation controls back onto the Order
 * being edited. Each handler reads the selected entry's id through GetSelectedId and assigns it to
 * the matching Order property. A null Order makes every handler do nothing.
 */
using System;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetOrder : PropertySheetControl
    {
        #region Relation handlers
        /// <summary>
        /// The id of the short view that a relation control shows, or null when nothing or the
        /// empty entry is selected.
        /// </summary>
        private static string GetSelectedId(OneToOneRelation relation)
        {
            // The as-casts turn an empty selection or an entry of another type into null instead
            // of throwing, so the method yields null rather than failing.
            OneToOneRelationStruct selected = relation.SelectedObject as OneToOneRelationStruct;
            ShortView view = (selected == null) ? null : selected.RelatedObject as ShortView;
            return (view == null) ? null : view.Id;
        }

        // Each handler writes the choice back to the order only when it differs; the order's
        // change notification then refreshes the rest of the sheet.
        private void oneToOneRelationB2BCustomer_SelectedObjectChanged(object sender, EventArgs e)
        {
            string id = GetSelectedId(oneToOneRelationB2BCustomer);
            // Clearing the control gives a null id, which is written as null here, so the order's
            // customer link is removed.
            if (Order != null && Order.B2BCustomerId != id)
            {
                Order.B2BCustomerId = id;
            }
        }

        private void oneToOneRelationSource_SelectedObjectChanged(object sender, EventArgs e)
        {
            string id = GetSelectedId(oneToOneRelationSource);
            if (Order != null && Order.SourceId != id)
            {
                Order.SourceId = id;
            }
        }

        private void oneToOneRelationRejectionReason_SelectedObjectChanged(object sender, EventArgs e)
        {
            string id = GetSelectedId(oneToOneRelationRejectionReason);
            if (Order != null && Order.RejectionReasonId != id)
            {
                Order.RejectionReasonId = id;
            }
        }

        /// <summary>
        /// Unlike the other handlers, a null id is ignored, so clearing this control leaves the
        /// order's current delivery mode in place.
        /// </summary>
        private void oneToOneRelationDeliveryMode_SelectedObjectChanged(object sender, EventArgs e)
        {
            string id = GetSelectedId(oneToOneRelationDeliveryMode);
            if (Order != null && id != null)
            {
                // Enum.Parse accepts either a member name or a numeric string, so an id of "2"
                // yields the member whose value is 2; an id that matches neither throws
                // ArgumentException out of the event handler.
                OrderDeliveryModeEnum deliveryMode = (OrderDeliveryModeEnum)Enum.Parse(typeof(OrderDeliveryModeEnum), id);
                if (Order.DeliveryMode != deliveryMode)
                {
                    Order.DeliveryMode = deliveryMode;
                }
            }
        }

        /// <summary>
        /// Location and country follow the same rule as the customer, source and rejection reason:
        /// a cleared selection writes null.
        /// </summary>
        private void oneToOneRelationLocation_SelectedObjectChanged(object sender, EventArgs e)
        {
            string id = GetSelectedId(oneToOneRelationLocation);
            if (Order != null && Order.LocationId != id)
            {
                Order.LocationId = id;
            }
        }

        private void oneToOneRelationCountry_SelectedObjectChanged(object sender, EventArgs e)
        {
            string id = GetSelectedId(oneToOneRelationCountry);
            if (Order != null && Order.CountryId != id)
            {
                Order.CountryId = id;
            }
        }
        #endregion
    }
}
