using lorlaVik.AutoCad.Dim;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Controls;
using Timer = System.Windows.Forms.Timer;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Wrapper control to manage property to a json file
    /// </summary>
    public class lhPropertyBase : UserControl, INotifyPropertyChanged
    {
        #region Public Fields

        /// <summary>
        /// <see cref="TextBox"/> to make possible edit kpath
        /// </summary>
        public TextBox TB;

        /// <summary>
        /// Label value to use as Title
        /// </summary>
        public Label BTN;

        /// <summary>
        /// <see cref="Label"/> with reference kpath
        /// </summary>
        public Label lbTitle;

        /// <summary>
        /// Container for the control
        /// </summary>
        public Grid GR;

        /// <summary>
        /// Timer used by <see cref="AssyncTimerUpdate"/>
        /// </summary>
        public Timer TimerUpdate;

        #endregion Public Fields

        #region Public Properties

        /// <summary>
        /// <c>kpath</c> reference to the property
        /// </summary>
        public string kpath { get; set; }

        /// <summary>
        /// <c>kname</c> Bottom name
        /// </summary>
        public string kname { get; set; }

        public string OldKpath { get; set; }
        public string defaultValue { get; set; }
        #endregion Public Properties

        #region ReadValues

        /// <summary>
        /// Assinc method to update UI after an interval
        /// </summary>
        /// <param name="ev">Event to do timed</param>
        /// <param name="miliseconds">Intervall in miliseconds(default 500 miliseconds)</param>
        public void AssyncTimerUpdate(EventHandler ev, int miliseconds = 500)
        {
            // The handler is attached only when the timer is first made. Later calls restart the
            // countdown but keep the first handler, so ev is ignored after that.
            if (TimerUpdate == null)
            {
                TimerUpdate = new();
                TimerUpdate.Tick += ev;
            }
            else
            {
                TimerUpdate.Stop();
            }
            // Each call pushes the tick back by a full interval. The timer is never stopped after
            // it ticks, so it keeps ticking at that interval.
            TimerUpdate.Interval = miliseconds;
            TimerUpdate.Start();
        }

        #endregion ReadValues

        #region Change String UI

        /// <summary>
        /// Keeps the old path, sets the new one and records a default value. Anything other than a
        /// DarkCombobox must be a TextBoxWithGetDist, or the cast throws.
        /// </summary>
        public void UpdateKpath(string newkpath, object def = null)
        {
            string AP = kpath;
            OldKpath = AP;
            kpath = newkpath;
            var val = (this is DarkCombobox d) ? d.Value : ((TextBoxWithGetDist)this).Value;
            if (def != null)
            {
                // A control passed as def gives its current value read as text; any other object
                // is turned into text.
                if (def is System.Windows.Controls.Control c)
                {
                    val = c.ReadProperty<string>();
                }
                else
                {
                    val = def + "";
                }
            }
            defaultValue = val;
        }

        /// <summary>
        /// Raises PropertyChanged only when the value really changes, and returns whether it did.
        /// </summary>
        protected bool SetField<T>(ref T field, T value, string propertyName)
        {
            if (EqualityComparer<T>.Default.Equals(field, value))
            {
                return false;
            }

            field = value;
            OnPropertyChanged(propertyName);
            return true;
        }
        #endregion Change String UI

        #region INotifyPropertyChanged implementation

        #region Properties

        /// <summary>
        /// Value to update in UI
        /// </summary>
        public string Value
        {
            // The value is stored in the title label's tooltip, so setting the tooltip elsewhere
            // changes the value.
            get => lbTitle.ToolTip + "";
            set => lbTitle.ToolTip = value;
        }

        #endregion Properties

        #region PropertyChanged

        /// <summary>
        /// Multicast event for property change notifications.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raise property change notification for the specified property
        /// </summary>
        /// <param name="propertyName">The name of the property that's changed.</param>
        public void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion PropertyChanged

        #endregion INotifyPropertyChanged implementation
    }
}
