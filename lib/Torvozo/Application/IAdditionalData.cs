// Torvozo.Application: one step of a wizard (additional data window): its texts, its control and
// the validation of what was entered.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.Application
{
    public interface IAdditionalData : INotifyPropertyChanged, IDisposable
    {
        event ValueChangedEventHandler ValueChanged;

        Icon Icon { get; }
        string Title { get; }
        string ControlHeader { get; }
        Image DefinitionImage { get; }
        string DefinitionText { get; }
        Control Control { get; }
        bool ControlMustBeShow { get; }
        bool FirstPresentation { get; set; }
        bool Modified { get; set; }
        bool IsMandatoryDataFilled { get; }

        void CreateControl();
        bool ValidateValues();
    }
}
