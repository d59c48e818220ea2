/*
 * Adds eight settings to the WPF status bar: visibility flags, left and right message texts, an
 * icon, and a progress value and maximum. Each setting can be styled and bound, and each change is
 * reported as a bubbling routed event. Every setting is a dependency property registered in the
 * static constructor together with its routed event. When the property system sees the value
 * change, it calls a private static callback, which packs the old and new values into routed-event
 * arguments. The callback then hands them to a protected virtual method that raises the event. How
 * the settings are drawn is left to the control's style and template, found through the overridden
 * default style key.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Media;

namespace GallaTor.UI.Wpf.Controls // WindowStatusBar
{
    /// <summary>
    /// Inherits StatusBar's item handling and adds no instance fields. All state lives in the
    /// dependency properties, so values set in XAML, styles, bindings or code all pass through the
    /// same change callbacks.
    /// </summary>
    public class WindowStatusBar : StatusBar
    {
        #region Show C# Properties

        /// <summary>
        /// Identifier for the flag that defaults to true. Both this field and the event below are
        /// assigned once in the static constructor, before any instance exists.
        /// </summary>
        public static readonly DependencyProperty ShowStatusBarProperty;
        /// <summary>
        /// Raised after ShowStatusBar changes. It bubbles, so an ancestor element can handle it
        /// without holding a reference to this control.
        /// </summary>
        public static readonly RoutedEvent ShowStatusBarChangedEvent;

        /// <summary>
        /// These attributes only place the property in designer property grids under the
        /// "WindowStatusBar" category. Binding works because the property is a dependency property,
        /// and since no two-way flag is registered, bindings to it default to one-way.
        /// </summary>
        [Browsable(true)]
        [Category("WindowStatusBar")]
        [Bindable(true)]
        public bool ShowStatusBar
        {
            // The unboxing cast matches because the property is registered as bool, and the
            // property system refuses values of other types.
            get { return (bool)GetValue(ShowStatusBarProperty); }
            set { SetValue(ShowStatusBarProperty, value); }
        }

        /// <summary>
        /// Handlers go into the element's routed-event handler store through AddHandler rather than
        /// into a delegate field, so handlers added here and handlers attached in XAML are reached
        /// by the same RaiseEvent call.
        /// </summary>
        public event RoutedPropertyChangedEventHandler<bool> ShowStatusBarChanged
        {
            add { AddHandler(ShowStatusBarChangedEvent, value); }
            remove { RemoveHandler(ShowStatusBarChangedEvent, value); }
        }

        #endregion

        #region Message C# Properties

        /// <summary>
        /// Text of the main message. Its default is the literal "Message ...", so an unset bar
        /// carries that text rather than nothing. Null can be assigned and is passed through to the
        /// change event as null.
        /// </summary>
        public static readonly DependencyProperty MessageProperty;
        public static readonly RoutedEvent MessageChangedEvent;

        [Browsable(true)]
        [Category("WindowStatusBar")]
        [Bindable(true)]
        public string Message
        {
            get { return (string)GetValue(MessageProperty); }
            set { SetValue(MessageProperty, value); }
        }

        public event RoutedPropertyChangedEventHandler<string> MessageChanged
        {
            add { AddHandler(MessageChangedEvent, value); }
            remove { RemoveHandler(MessageChangedEvent, value); }
        }

        #endregion

        #region MessageIcon C# Properties

        /// <summary>
        /// Icon of the message panel
        /// </summary>
        public static readonly DependencyProperty MessageIconProperty;
        /// <summary>
        /// Raised after MessageIcon changes. The old or new value in its arguments is null when no
        /// icon was or is set, and null is the default.
        /// </summary>
        public static readonly RoutedEvent MessageIconChangedEvent;

        [Browsable(true)]
        [Category("WindowStatusBar")]
        [Bindable(true)]
        public ImageSource MessageIcon
        {
            get { return (ImageSource)GetValue(MessageIconProperty); }
            set { SetValue(MessageIconProperty, value); }
        }

        public event RoutedPropertyChangedEventHandler<ImageSource> MessageIconChanged
        {
            add { AddHandler(MessageIconChangedEvent, value); }
            remove { RemoveHandler(MessageIconChangedEvent, value); }
        }

        #endregion

        #region ShowMessageIcon C# Properties

        /// <summary>
        /// Flag kept separate from MessageIcon, with default false. The two are independent, so
        /// setting the icon does not turn this flag on and clearing the flag does not clear the
        /// icon.
        /// </summary>
        public static readonly DependencyProperty ShowMessageIconProperty;
        public static readonly RoutedEvent ShowMessageIconChangedEvent;

        [Browsable(true)]
        [Category("WindowStatusBar")]
        [Bindable(true)]
        public bool ShowMessageIcon
        {
            get { return (bool)GetValue(ShowMessageIconProperty); }
            set { SetValue(ShowMessageIconProperty, value); }
        }
        public event RoutedPropertyChangedEventHandler<bool> ShowMessageIconChanged
        {
            add { AddHandler(ShowMessageIconChangedEvent, value); }
            remove { RemoveHandler(ShowMessageIconChangedEvent, value); }
        }
        #endregion

        #region RightMessage C# Properties

        /// <summary>
        /// Second message string, default "R_MSG". It has its own change event, separate from the
        /// one for Message.
        /// </summary>
        public static readonly DependencyProperty RightMessageProperty;
        public static readonly RoutedEvent RightMessageChangedEvent;

        [Browsable(true)]
        [Category("WindowStatusBar")]
        [Bindable(true)]
        public string RightMessage
        {
            get { return (string)GetValue(RightMessageProperty); }
            set { SetValue(RightMessageProperty, value); }
        }

        public event RoutedPropertyChangedEventHandler<string> RightMessageChanged
        {
            add { AddHandler(RightMessageChangedEvent, value); }
            remove { RemoveHandler(RightMessageChangedEvent, value); }
        }
        #endregion

        #region ProgressShow C# Properties

        /// <summary>
        /// Flag for the progress display, default false. Changing it leaves ProgressValue and
        /// ProgressMax untouched, so they keep their values while hidden.
        /// </summary>
        public static readonly DependencyProperty ProgressShowProperty;
        public static readonly RoutedEvent ProgressShowChangedEvent;

        [Browsable(true)]
        [Category("WindowStatusBar")]
        [Bindable(true)]
        public bool ProgressShow
        {
            get { return (bool)GetValue(ProgressShowProperty); }
            set { SetValue(ProgressShowProperty, value); }
        }

        public event RoutedPropertyChangedEventHandler<bool> ProgressShowChanged
        {
            add { AddHandler(ProgressShowChangedEvent, value); }
            remove { RemoveHandler(ProgressShowChangedEvent, value); }
        }
        #endregion

        #region ProgressValue C# Properties

        /// <summary>
        /// Current progress. No coercion or validation callback is registered, so any int, negative
        /// or above ProgressMax, is stored and reported as given; for example, 150 with a maximum
        /// of 100.
        /// </summary>
        public static readonly DependencyProperty ProgressValueProperty;
        public static readonly RoutedEvent ProgressValueChangedEvent;

        [Browsable(true)]
        [Category("WindowStatusBar")]
        [Bindable(true)]
        public int ProgressValue
        {
            get { return (int)GetValue(ProgressValueProperty); }
            set { SetValue(ProgressValueProperty, value); }
        }

        public event RoutedPropertyChangedEventHandler<int> ProgressValueChanged
        {
            add { AddHandler(ProgressValueChangedEvent, value); }
            remove { RemoveHandler(ProgressValueChangedEvent, value); }
        }

        #endregion

        #region ProgressMax C# Properties

        /// <summary>
        /// Upper bound for progress, default 100. Changing it does not re-check ProgressValue, so
        /// lowering it from 100 to 50 while the value is 80 leaves the value at 80.
        /// </summary>
        public static readonly DependencyProperty ProgressMaxProperty;
        public static readonly RoutedEvent ProgressMaxChangedEvent;

        [Browsable(true)]
        [Category("WindowStatusBar")]
        [Bindable(true)]
        public int ProgressMax
        {
            get { return (int)GetValue(ProgressMaxProperty); }
            set { SetValue(ProgressMaxProperty, value); }
        }

        public event RoutedPropertyChangedEventHandler<int> ProgressMaxChanged
        {
            add { AddHandler(ProgressMaxChangedEvent, value); }
            remove { RemoveHandler(ProgressMaxChangedEvent, value); }
        }
        #endregion

        /// <summary>
        /// Runs once before the type is first used. The event fields are read by the callbacks only
        /// when a value later changes, and by that time every field has been assigned.
        /// </summary>
        static WindowStatusBar()
        {
            // Because the metadata default is true, the first assignment of false reports OldValue
            // true and NewValue false.
            ShowStatusBarProperty = DependencyProperty.Register("ShowStatusBar", typeof(bool), typeof(WindowStatusBar), new FrameworkPropertyMetadata(true, new PropertyChangedCallback(OnShowStatusBarChanged)));
            ShowStatusBarChangedEvent = EventManager.RegisterRoutedEvent("ShowStatusBarChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<bool>), typeof(WindowStatusBar));

            // Metadata defaults such as "Message ..." are shared by all instances until a local
            // value, style or binding supplies another.
            MessageProperty = DependencyProperty.Register("Message", typeof(string), typeof(WindowStatusBar), new FrameworkPropertyMetadata("Message ...", new PropertyChangedCallback(OnMessageChanged)));
            MessageChangedEvent = EventManager.RegisterRoutedEvent("MessageChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<string>), typeof(WindowStatusBar));

            MessageIconProperty = DependencyProperty.Register("MessageIcon", typeof(ImageSource), typeof(WindowStatusBar), new FrameworkPropertyMetadata(null, new PropertyChangedCallback(OnMessageIconChanged)));
            MessageIconChangedEvent = EventManager.RegisterRoutedEvent("MessageIconChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<ImageSource>), typeof(WindowStatusBar));

            ShowMessageIconProperty = DependencyProperty.Register("ShowMessageIcon", typeof(bool), typeof(WindowStatusBar), new FrameworkPropertyMetadata(false, new PropertyChangedCallback(OnShowMessageIconChanged)));
            ShowMessageIconChangedEvent = EventManager.RegisterRoutedEvent("ShowMessageIconChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<bool>), typeof(WindowStatusBar));

            RightMessageProperty = DependencyProperty.Register("RightMessage", typeof(string), typeof(WindowStatusBar), new FrameworkPropertyMetadata("R_MSG", new PropertyChangedCallback(OnRightMessageChanged)));
            RightMessageChangedEvent = EventManager.RegisterRoutedEvent("RightMessageChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<string>), typeof(WindowStatusBar));

            ProgressShowProperty = DependencyProperty.Register("ProgressShow", typeof(bool), typeof(WindowStatusBar), new FrameworkPropertyMetadata(false, new PropertyChangedCallback(OnProgressShowChanged)));
            ProgressShowChangedEvent = EventManager.RegisterRoutedEvent("ProgressShowChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<bool>), typeof(WindowStatusBar));

            // ProgressValue starts at 0 and ProgressMax at 100, so a new bar with progress shown
            // starts at 0 out of 100.
            ProgressValueProperty = DependencyProperty.Register("ProgressValue", typeof(int), typeof(WindowStatusBar), new FrameworkPropertyMetadata(0, new PropertyChangedCallback(OnProgressValueChanged)));
            ProgressValueChangedEvent = EventManager.RegisterRoutedEvent("ProgressValueChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<int>), typeof(WindowStatusBar));

            ProgressMaxProperty = DependencyProperty.Register("ProgressMax", typeof(int), typeof(WindowStatusBar), new FrameworkPropertyMetadata(100, new PropertyChangedCallback(OnProgressMaxChanged)));
            ProgressMaxChangedEvent = EventManager.RegisterRoutedEvent("ProgressMaxChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<int>), typeof(WindowStatusBar));

            // Makes WPF look for a style keyed by WindowStatusBar instead of reusing the StatusBar
            // style. Without this line, the inherited StatusBar style and template would apply,
            // and nothing in them refers to the added properties.
            DefaultStyleKeyProperty.OverrideMetadata(typeof(WindowStatusBar), new FrameworkPropertyMetadata(typeof(WindowStatusBar)));
        }

        /// <summary>
        /// Called by the property system only when the effective value actually changes, so
        /// assigning true over true raises nothing. The cast assumes obj is a WindowStatusBar,
        /// which holds when the value is set through this class's properties.
        /// </summary>
        private static void OnShowStatusBarChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            var e = (WindowStatusBar)obj;

            // For the boxed bool values this property holds, Convert.ToBoolean gives the same
            // result as the plain casts used by the other callbacks.
            var s = new RoutedPropertyChangedEventArgs<bool>(Convert.ToBoolean(args.OldValue), Convert.ToBoolean(args.NewValue), ShowStatusBarChangedEvent);

            e.OnShowStatusBarChanged(s);
        }

        /// <summary>
        /// Protected virtual step between the callback and RaiseEvent. A subclass override can act
        /// on the change first, and the event reaches handlers only if that override calls this
        /// base version.
        /// </summary>
        protected virtual void OnShowStatusBarChanged(RoutedPropertyChangedEventArgs<bool> args)
        {
            RaiseEvent(args);
        }

        private static void OnMessageChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            var e = (WindowStatusBar)obj;

            // Strings are cast, not converted, so a null old or new message stays null in the
            // arguments rather than becoming an empty string.
            var s = new RoutedPropertyChangedEventArgs<string>((string)args.OldValue, (string)args.NewValue, MessageChangedEvent);

            e.OnMessageChanged(s);
        }

        protected virtual void OnMessageChanged(RoutedPropertyChangedEventArgs<string> args)
        {
            RaiseEvent(args);
        }

        private static void OnMessageIconChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            var e = (WindowStatusBar)obj;

            var s = new RoutedPropertyChangedEventArgs<ImageSource>((ImageSource)args.OldValue, (ImageSource)args.NewValue, MessageIconChangedEvent);

            e.OnMessageIconChanged(s);
        }

        protected virtual void OnMessageIconChanged(RoutedPropertyChangedEventArgs<ImageSource> args)
        {
            RaiseEvent(args);
        }

        private static void OnShowMessageIconChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            var e = (WindowStatusBar)obj;

            // Unboxes the stored bool values directly; the property system guarantees both old and
            // new values are of the registered type.
            var s = new RoutedPropertyChangedEventArgs<bool>((bool)args.OldValue, (bool)args.NewValue, ShowMessageIconChangedEvent);

            e.OnShowMessageIconChanged(s);
        }

        protected virtual void OnShowMessageIconChanged(RoutedPropertyChangedEventArgs<bool> args)
        {
            RaiseEvent(args);
        }

        private static void OnRightMessageChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            var e = (WindowStatusBar)obj;

            var s = new RoutedPropertyChangedEventArgs<string>((string)args.OldValue, (string)args.NewValue, RightMessageChangedEvent);

            e.OnRightMessageChanged(s);
        }

        protected virtual void OnRightMessageChanged(RoutedPropertyChangedEventArgs<string> args)
        {
            RaiseEvent(args);
        }

        private static void OnProgressShowChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            var e = (WindowStatusBar)obj;

            var s = new RoutedPropertyChangedEventArgs<bool>((bool)args.OldValue, (bool)args.NewValue, ProgressShowChangedEvent);

            e.OnProgressShowChanged(s);
        }

        protected virtual void OnProgressShowChanged(RoutedPropertyChangedEventArgs<bool> args)
        {
            RaiseEvent(args);
        }

        private static void OnProgressValueChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            var e = (WindowStatusBar)obj;

            // Values pass through unchanged, so a handler can receive numbers outside 0 to
            // ProgressMax, such as -5 or 150.
            var s = new RoutedPropertyChangedEventArgs<int>((int)args.OldValue, (int)args.NewValue, ProgressValueChangedEvent);

            e.OnProgressValueChanged(s);
        }

        protected virtual void OnProgressValueChanged(RoutedPropertyChangedEventArgs<int> args)
        {
            RaiseEvent(args);
        }

        private static void OnProgressMaxChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            var e = (WindowStatusBar)obj;

            // Old and new maxima are reported as given. For a change from 100 to 50, handlers see
            // OldValue 100 and NewValue 50, and ProgressValue is not touched.
            var s = new RoutedPropertyChangedEventArgs<int>((int)args.OldValue, (int)args.NewValue, ProgressMaxChangedEvent);

            e.OnProgressMaxChanged(s);
        }

        /// <summary>
        /// Last of the eight raise points, all built the same way. A new property needs a field
        /// pair, a registration in the static constructor, a static callback and a virtual raiser
        /// like these.
        /// </summary>
        protected virtual void OnProgressMaxChanged(RoutedPropertyChangedEventArgs<int> args)
        {
            RaiseEvent(args);
        }
    }
}
