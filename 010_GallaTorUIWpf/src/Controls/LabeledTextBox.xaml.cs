/*
 * Adds to TextBox a ShowLabel flag (default true) and a LabelText string (default "LabelText :"),
 * both dependency properties that can be bound or styled. Each has a bubbling routed event: a
 * static change callback packs the old and new values into RoutedPropertyChangedEventArgs and
 * passes them to a protected virtual method, which raises the event from the text box. The static
 * constructor sets all of this up, plus the default-style key, once per type before first use.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace GallaTor.UI.Wpf.Controls
{
    /// <summary>
    /// Text editing behavior is inherited from TextBox unchanged; only the label members below are
    /// added.
    /// </summary>
    public class LabeledTextBox : TextBox
    {
        #region Constructeur

        /// <summary>
        /// Constructeur statique permettant d'initialiser les propriétés de dépendance
        /// </summary>
        static LabeledTextBox()
        {
            // Registration happens once per type, and the returned identifier is the key for
            // GetValue, SetValue and bindings; a second Register under the same name and owner
            // would throw.
            ShowLabelProperty = DependencyProperty.Register(nameof(ShowLabel),
                                                            typeof(bool),
                                                            typeof(LabeledTextBox),
                                                            new FrameworkPropertyMetadata(true,
                                                                                          OnShowLabelChanged));

            // Handlers attached to an ancestor receive the event after those on the text box
            // itself, because the route runs upward.
            ShowLabelChangedEvent = EventManager.RegisterRoutedEvent(nameof(ShowLabelChanged),
                                                                     RoutingStrategy.Bubble,
                                                                     typeof(RoutedPropertyChangedEventHandler<bool>),
                                                                     typeof(LabeledTextBox));

            // The callback fires only on a real change of effective value; with the placeholder
            // default, assigning "LabelText :" again raises nothing.
            LabelTextProperty = DependencyProperty.Register(nameof(LabelText),
                                                            typeof(string),
                                                            typeof(LabeledTextBox),
                                                            new FrameworkPropertyMetadata("LabelText :",
                                                                                          OnLabelTextChanged));

            LabelTextChangedEvent = EventManager.RegisterRoutedEvent(nameof(LabelTextChanged),
                                                                     RoutingStrategy.Bubble,
                                                                     typeof(RoutedPropertyChangedEventHandler<string>),
                                                                     typeof(LabeledTextBox));

#pragma warning disable CS0612 // Type or member is obsolete
            // Points the default-style lookup at LabeledTextBox, so a style keyed by this type
            // provides the template; otherwise TextBox's own style would apply.
            DefaultStyleKeyProperty.OverrideMetadata(typeof(LabeledTextBox),
                                                     new FrameworkPropertyMetadata(typeof(LabeledTextBox)));
#pragma warning restore CS0612 // Type or member is obsolete
        }

        #endregion

        #region Propriétés

        #region ShowLabel

        /// <summary>
        /// Afficher ou non le label
        /// </summary>
        [Browsable(true)]
        [Category("Appearance")]
        public bool ShowLabel
        {
            get
            {
                // GetValue returns the effective value, which may come from a local set, a style
                // or a binding, not only from the setter below.
                return (bool)GetValue(ShowLabelProperty);
            }
            set
            {
                SetValue(ShowLabelProperty,
                         value);
            }
        }

        public static readonly DependencyProperty ShowLabelProperty;

        public event RoutedPropertyChangedEventHandler<bool> ShowLabelChanged
        {
            add => AddHandler(ShowLabelChangedEvent,
                              value);

            remove => RemoveHandler(ShowLabelChangedEvent,
                                    value);
        }

        public static readonly RoutedEvent ShowLabelChangedEvent;

        private static void OnShowLabelChanged(DependencyObject obj,
                                               DependencyPropertyChangedEventArgs args)
        {
            LabeledTextBox source = (LabeledTextBox)obj;
            // OldValue and NewValue are unboxed from the change args; toggling from false to true
            // gives OldValue false and NewValue true.
            RoutedPropertyChangedEventArgs<bool> e = new RoutedPropertyChangedEventArgs<bool>((bool)args.OldValue,
                                                                                             (bool)args.NewValue,
                                                                                             ShowLabelChangedEvent);
            source.OnShowLabelChanged(e);
        }

        /// <summary>
        /// Subclasses can override to react to the change; omitting the base call means
        /// ShowLabelChanged is never raised.
        /// </summary>
        protected virtual void OnShowLabelChanged(RoutedPropertyChangedEventArgs<bool> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #region Label

        /// <summary>
        /// Titre du layout
        /// </summary>
        [Browsable(true)]
        [Category("Appearance")]
        public string LabelText
        {
            get
            {
                return (string)GetValue(LabelTextProperty);
            }
            set
            {
                SetValue(LabelTextProperty,
                         value);
            }
        }

        public static readonly DependencyProperty LabelTextProperty;

        public event RoutedPropertyChangedEventHandler<string> LabelTextChanged
        {
            add => AddHandler(LabelTextChangedEvent,
                              value);

            remove => RemoveHandler(LabelTextChangedEvent,
                                    value);
        }

        public static readonly RoutedEvent LabelTextChangedEvent;

        private static void OnLabelTextChanged(DependencyObject obj,
                                               DependencyPropertyChangedEventArgs args)
        {
            LabeledTextBox source = (LabeledTextBox)obj;
            // Plain casts keep null as null, so a handler may see a null OldValue or NewValue when
            // the label is cleared.
            RoutedPropertyChangedEventArgs<string> e = new RoutedPropertyChangedEventArgs<string>((string)args.OldValue,
                                                                                                  (string)args.NewValue,
                                                                                                  LabelTextChangedEvent);
            source.OnLabelTextChanged(e);
        }

        protected virtual void OnLabelTextChanged(RoutedPropertyChangedEventArgs<string> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #endregion
    }
}
