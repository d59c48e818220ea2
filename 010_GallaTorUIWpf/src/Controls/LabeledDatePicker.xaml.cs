/*
 * Extends DatePicker with two dependency properties, ShowLabel (default true) and LabelText
 * (default "LabelText :"), each paired with a bubbling routed event that reports the old and new
 * value. The static constructor registers the properties, their events and the type's own
 * default-style key before any instance exists. When a property's effective value changes, WPF
 * calls a static callback, which wraps the values in RoutedPropertyChangedEventArgs and hands them
 * to a protected virtual method that raises the event from the instance.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace GallaTor.UI.Wpf.Controls
{
    public class LabeledDatePicker : DatePicker
    {
        #region Constructeur

        /// <summary>
        /// Constructeur statique permettant d'initialiser les propriétés de dépendance
        /// </summary>
        static LabeledDatePicker()
        {
            // The change callback runs only when the effective value actually differs, so setting
            // ShowLabel to true while it is already true raises no event.
            ShowLabelProperty = DependencyProperty.Register(nameof(ShowLabel),
                                                            typeof(bool),
                                                            typeof(LabeledDatePicker),
                                                            new FrameworkPropertyMetadata(true,
                                                                                          OnShowLabelChanged));

            // Bubble routing sends the event from this picker up through its ancestors, so one
            // handler on a container can watch several pickers.
            ShowLabelChangedEvent = EventManager.RegisterRoutedEvent(nameof(ShowLabelChanged),
                                                                     RoutingStrategy.Bubble,
                                                                     typeof(RoutedPropertyChangedEventHandler<bool>),
                                                                     typeof(LabeledDatePicker));

            // The placeholder default is shared by every instance that leaves LabelText unset.
            LabelTextProperty = DependencyProperty.Register(nameof(LabelText),
                                                            typeof(string),
                                                            typeof(LabeledDatePicker),
                                                            new FrameworkPropertyMetadata("LabelText :",
                                                                                          OnLabelTextChanged));

            LabelTextChangedEvent = EventManager.RegisterRoutedEvent(nameof(LabelTextChanged),
                                                                     RoutingStrategy.Bubble,
                                                                     typeof(RoutedPropertyChangedEventHandler<string>),
                                                                     typeof(LabeledDatePicker));

#pragma warning disable CS0612 // Type or member is obsolete
            // WPF then looks up the default style keyed by LabeledDatePicker instead of
            // DatePicker's, so a style written for this type supplies its template; without this
            // the control would take the plain DatePicker look.
            DefaultStyleKeyProperty.OverrideMetadata(typeof(LabeledDatePicker),
                                                     new FrameworkPropertyMetadata(typeof(LabeledDatePicker)));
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
                // The cast cannot fail: the property is registered as bool with a bool default, so
                // its value is never null.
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
            LabeledDatePicker source = (LabeledDatePicker)obj;
            // Setting ShowLabel from true to false yields OldValue true, NewValue false and
            // RoutedEvent ShowLabelChangedEvent; the RoutedEvent set here tells RaiseEvent which
            // event to route.
            RoutedPropertyChangedEventArgs<bool> e = new RoutedPropertyChangedEventArgs<bool>((bool)args.OldValue,
                                                                                             (bool)args.NewValue,
                                                                                             ShowLabelChangedEvent);
            // Forwarding to the instance method is what lets a subclass hook the change, since the
            // static callback cannot be overridden.
            source.OnShowLabelChanged(e);
        }

        /// <summary>
        /// An override that skips the base call stops ShowLabelChanged from reaching any handler.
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
            LabeledDatePicker source = (LabeledDatePicker)obj;
            // Convert.ToString returns an empty string for null, so handlers never receive null
            // here; clearing the label from "Date :" to null arrives as OldValue "Date :" and
            // NewValue empty.
            RoutedPropertyChangedEventArgs<string> e = new RoutedPropertyChangedEventArgs<string>(Convert.ToString(args.OldValue,
                                                                                                                   System.Globalization.CultureInfo.CurrentCulture),
                                                                                                  Convert.ToString(args.NewValue,
                                                                                                                   System.Globalization.CultureInfo.CurrentCulture),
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
