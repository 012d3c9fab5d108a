/*
 * Binds a WPF user control to a stored setting addressed by a path and a name, and raises change
 * notifications for three string values. UpdateKpath reads the setting through Regs.Get and writes
 * it into the combo box or text box of the two handled subclasses. During that write, kpath is
 * blanked and then restored. AssyncTimerUpdate restarts a timer on every text edit, so the handler
 * runs only after typing pauses. Value, Value1 and Value2 share SetField.
 */
using lorlaVik;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Media3D;


namespace lorlaVik.Controls
{
    public class lhPropertyBase : UserControl ,System.ComponentModel.INotifyPropertyChanged

    {

        public string kpath { get; set; }
        public string kname { get; set; }
        public string OldKpath { get; set; }

        public string defaultValue { get; set; }
        /// <summary>
        /// Each call replaces TimerUpdate with a new timer and adds another TextChanged handler.
        /// Stop then Start resets the countdown, so with the 500 ms default the tick comes 500 ms
        /// after the last keystroke.
        /// </summary>
        public void AssyncTimerUpdate(EventHandler ev, int miliseconds = 500)
        {
            TimerUpdate = new System.Windows.Forms.Timer();
            TimerUpdate.Interval = miliseconds; // in miliseconds
            TimerUpdate.Tick += ev;
            TB.TextChanged += (s1, e1) =>
            {
                TimerUpdate.Stop();
                TimerUpdate.Start();
            };
        }
        public void UpdateKpath(string newkpath, object def = null)
        {

            string name = this.Name;
            // The control's Name is the key name, and the default is def when given, otherwise
            // defaultValue.
            var i = Regs.Get<object>(newkpath, name,def??defaultValue,RegTFType.YesNo);
            // This is raised only when the lookup gives null and no def was passed.
            if (i == null && def == null) throw new System.Exception("Default value for Kpath: " + newkpath + " Kname: " + name + " must not be Null");
            string r = i.ToString();
            // Only DarkCombobox and TextBoxWithGetDist are handled; any other subclass reads the
            // setting but shows nothing.
            if (this is DarkCombobox)
            {
                DarkCombobox dc = (DarkCombobox)this;
                dc.kpath = "";
                dc.CBList.Text = r;
                dc.kpath = newkpath;

            }
            else if (this is TextBoxWithGetDist)
            {
                TextBoxWithGetDist dc = (TextBoxWithGetDist)this;
                dc.kpath = "";
                dc.TB.Text=r;
                dc.kpath = newkpath;
 
            }
        }



        private string mvalue = "";
        public string Value {
            get { return mvalue; }
            set { this.SetField(ref mvalue, value, "Value"); }
        }
        private string mvalue1 = "";
        public string Value1
        {
            get { return mvalue1; }
            set { this.SetField(ref mvalue1, value, "Value1"); }
        }
        private string mvalue2 = "";
        public string Value2
        {
            get { return mvalue2; }
            set { this.SetField(ref mvalue2, value, "Value2"); }
        }
        public TextBox TB = new TextBox();
        public Label lbTitle = new Label();
        public Label BTN = new Label();

        public Grid GR = null;
        public System.Windows.Forms.Timer TimerUpdate = new System.Windows.Forms.Timer();

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        public void OnPropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = this.PropertyChanged;
            if (handler != null)
            {
                handler(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
        protected bool SetField<T>(ref T field, T value, string propertyName)
        {
            // Equal values return false with no PropertyChanged; for example, setting Value to ""
            // at start raises nothing.
            if (EqualityComparer<T>.Default.Equals(field, value)) return false;
            field = value;
            this.OnPropertyChanged(propertyName);
            return true;
        }

    }
}
