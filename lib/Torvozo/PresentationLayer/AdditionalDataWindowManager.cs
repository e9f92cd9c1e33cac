// Torvozo.PresentationLayer: the window manager of a wizard (additional data window): it shows the
// control of the current step and the navigation buttons that EnabledActions allows.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.PresentationLayer
{
    public abstract class AdditionalDataWindowManager : SecondaryWindowManager
    {
        protected AdditionalDataWindowManager()
        {
            // The wizard frame has its own Finish and Cancel buttons, so the hosting form gets no
            // validation layout.
            ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.None;
        }

        /// <summary>The control of the current step.</summary>
        public abstract Control AdditionalDataControl { get; }

        public abstract EnabledActions4AdditionalDataWindowEnum EnabledActions { get; }

        /// <summary>
        /// The Skip button passes true and the Next button passes false.
        /// </summary>
        public abstract void GoToNext(bool withSkip);

        public abstract void GoToBack();

        /// <summary>
        /// The Finish button calls this with false, and the window closes with OK only when it
        /// returns true.
        /// </summary>
        public abstract bool FinishProcess(bool withSkip);

        /// <summary>
        /// Finishing from the host takes the same non-skipping path as the Finish button.
        /// </summary>
        public override bool FinishProcess()
        {
            return FinishProcess(false);
        }

        /// <summary>
        /// Each call builds a new frame that subscribes to this manager's PropertyChanged and
        /// unsubscribes when it is disposed.
        /// </summary>
        public override Control GetContentControl()
        {
            return new WizardControl(this);
        }

        /// <summary>The wizard's frame: the step's control above Back, Skip, Next and Finish.</summary>
        private class WizardControl : UserControl
        {
            private readonly AdditionalDataWindowManager _manager;
            private readonly Panel _stepPanel = new Panel { Dock = DockStyle.Fill, AutoScroll = true };
            private readonly Button _back = new Button { Text = FrameworkTexts.Get(FrameworkText.Back) };
            private readonly Button _skip = new Button { Text = FrameworkTexts.Get(FrameworkText.Skip) };
            private readonly Button _next = new Button { Text = FrameworkTexts.Get(FrameworkText.Next) };
            private readonly Button _finish = new Button { Text = FrameworkTexts.Get(FrameworkText.Finish) };
            private readonly Button _cancel = new Button { Text = FrameworkTexts.Get(FrameworkText.Cancel) };

            public WizardControl(AdditionalDataWindowManager manager)
            {
                _manager = manager;
                FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
                // With right-to-left flow the first control added sits rightmost, so the buttons
                // read Back, Skip, Next, Finish, Cancel from left to right.
                buttons.Controls.AddRange(new Control[] { _cancel, _finish, _next, _skip, _back });
                _back.Click += delegate { _manager.GoToBack(); };
                _skip.Click += delegate { _manager.GoToNext(true); };
                _next.Click += delegate { _manager.GoToNext(false); };
                // When FinishProcess returns false the window stays open on the current step.
                _finish.Click += delegate
                {
                    if (_manager.FinishProcess(false))
                    {
                        Close(DialogResult.OK);
                    }
                };
                _cancel.Click += delegate { Close(DialogResult.Cancel); };
                Controls.Add(_stepPanel);
                Controls.Add(buttons);
                // The subscription lets later changes refresh the frame, and ShowStep then fills
                // in the first step and the button states.
                _manager.PropertyChanged += Manager_PropertyChanged;
                ShowStep();
            }

            /// <summary>
            /// The result goes to the manager even when the frame is not yet on a form; only a form
            /// that is found gets its DialogResult set and is closed.
            /// </summary>
            private void Close(DialogResult result)
            {
                _manager.DialogResult = result;
                Form form = FindForm();
                if (form != null)
                {
                    form.DialogResult = result;
                    form.Close();
                }
            }

            private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
            {
                // A new step control or a new set of actions reruns ShowStep; a TitleText change
                // renames the form; any other property is ignored.
                if (e.PropertyName == "AdditionalDataControl" || e.PropertyName == "EnabledActions")
                {
                    ShowStep();
                }
                else if (e.PropertyName == "TitleText" && FindForm() != null)
                {
                    FindForm().Text = _manager.TitleText;
                }
            }

            private void ShowStep()
            {
                Control step = _manager.AdditionalDataControl;
                // A step already in the panel is not added again, so only the buttons refresh; a
                // null step leaves the previous control shown.
                if (step != null && !_stepPanel.Controls.Contains(step))
                {
                    // Clear removes the previous step without disposing it, so the manager can
                    // show it again later.
                    _stepPanel.Controls.Clear();
                    step.Dock = DockStyle.Fill;
                    _stepPanel.Controls.Add(step);
                }
                EnabledActions4AdditionalDataWindowEnum actions = _manager.EnabledActions;
                // Either the Back flag or the Previous flag enables Back.
                _back.Enabled = (actions & (EnabledActions4AdditionalDataWindowEnum.Back | EnabledActions4AdditionalDataWindowEnum.Previous)) != 0;
                // Skip needs both flags: actions holding Skip without Next leave the button
                // disabled.
                _skip.Enabled = (actions & EnabledActions4AdditionalDataWindowEnum.Skip) != 0 && (actions & EnabledActions4AdditionalDataWindowEnum.Next) != 0;
                _next.Enabled = (actions & EnabledActions4AdditionalDataWindowEnum.Next) != 0;
                _finish.Enabled = (actions & EnabledActions4AdditionalDataWindowEnum.Finish) != 0;
            }

            protected override void Dispose(bool disposing)
            {
                if (disposing)
                {
                    _manager.PropertyChanged -= Manager_PropertyChanged;
                    // Unsubscribing stops the manager from calling into a disposed frame; emptying
                    // the panel keeps the step control, which the manager supplies, out of the
                    // frame's disposal.
                    _stepPanel.Controls.Clear();
                }
                base.Dispose(disposing);
            }
        }
    }
}
