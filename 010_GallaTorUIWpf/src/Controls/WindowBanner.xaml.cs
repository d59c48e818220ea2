/*
 * Defines a lookless banner control whose appearance comes from a default style keyed by its type,
 * exposing eight bindable dependency properties: a visibility flag, a title, a description, an
 * image with maximum width and height, and the brush and thickness of a line. Every property
 * follows one pattern: the static constructor registers it with a default and a static change
 * callback, plus a bubbling routed event. When the effective value changes, the callback wraps old
 * and new values in RoutedPropertyChangedEventArgs and calls a protected virtual method that
 * raises the event from the banner instance. The class holds no other state.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace GallaTor.UI.Wpf.Controls
{
    /// <summary>
    /// Contrôle Bannière de fenêtre
    /// </summary>
    public class WindowBanner : Control
    {
        #region Constructeur

        /// <summary>
        /// Constructeur statique permettant d'initialiser les propriétés de dépendance
        /// </summary>
        static WindowBanner()
        {
            // ShowBanner defaults to true. This class only stores the flag and announces changes;
            // any hiding happens through what binds to the property.
            ShowBannerProperty = DependencyProperty.Register(nameof(ShowBanner),
                                                             typeof(bool),
                                                             typeof(WindowBanner),
                                                             new FrameworkPropertyMetadata(true,
                                                                                           OnShowBannerChanged));

            // RoutingStrategy.Bubble makes the event travel from the banner up its ancestors, so a
            // window can handle ShowBannerChanged from any banner it contains with one handler;
            // handlers must be of the RoutedPropertyChangedEventHandler<bool> type given here.
            ShowBannerChangedEvent = EventManager.RegisterRoutedEvent(nameof(ShowBannerChanged),
                                                                      RoutingStrategy.Bubble,
                                                                      typeof(RoutedPropertyChangedEventHandler<bool>),
                                                                      typeof(WindowBanner));

            // The placeholder title is the default for every banner that leaves Titre unset; a
            // string default is immutable, so sharing it between instances cannot leak changes
            // from one banner to another.
            TitreProperty = DependencyProperty.Register(nameof(Titre),
                                                        typeof(string),
                                                        typeof(WindowBanner),
                                                        new FrameworkPropertyMetadata("Titre de la fenêtre",
                                                                                      OnTitreChanged));

            // Registered under the name TitreChanged via nameof, so renaming the CLR event keeps
            // the routed event name in step.
            TitreChangedEvent = EventManager.RegisterRoutedEvent(nameof(TitreChanged),
                                                                 RoutingStrategy.Bubble,
                                                                 typeof(RoutedPropertyChangedEventHandler<string>),
                                                                 typeof(WindowBanner));

            // Like Titre, Description has a placeholder default and a callback that runs only when
            // the effective string actually changes, so repeating the same text raises no
            // DescriptionChanged.
            DescriptionProperty = DependencyProperty.Register(nameof(Description),
                                                              typeof(string),
                                                              typeof(WindowBanner),
                                                              new FrameworkPropertyMetadata("Description de la fenêtre",
                                                                                            OnDescriptionChanged));

            // Each property gets its own routed event rather than one shared event, so a handler
            // for DescriptionChanged is never called for title changes.
            DescriptionChangedEvent = EventManager.RegisterRoutedEvent(nameof(DescriptionChanged),
                                                                       RoutingStrategy.Bubble,
                                                                       typeof(RoutedPropertyChangedEventHandler<string>),
                                                                       typeof(WindowBanner));

            // This default BitmapImage is created once in the static constructor and is shared by
            // every banner that does not set Image. The pack URI points into the GallaTor.Wpf
            // assembly, so the image resource must be built into that assembly.
            ImageProperty = DependencyProperty.Register(nameof(Image),
                                                        typeof(ImageSource),
                                                        typeof(WindowBanner),
                                                        new FrameworkPropertyMetadata(new BitmapImage(new Uri("pack://application:,,,/GallaTor.Wpf;component/UI/Wpf/Controls/Images/file_broken.png")),
                                                                                      OnImageChanged));

            // The event is typed on ImageSource, so handlers get the old and new image objects,
            // not paths.
            ImageChangedEvent = EventManager.RegisterRoutedEvent(nameof(ImageChanged),
                                                                 RoutingStrategy.Bubble,
                                                                 typeof(RoutedPropertyChangedEventHandler<ImageSource>),
                                                                 typeof(WindowBanner));

            // PositiveInfinity is the value WPF uses for an unlimited MaxWidth, so by default the
            // image width is not capped; a finite value such as 64 limits it to 64
            // device-independent pixels where the value is used as a maximum width.
            ImageMaxWidthProperty = DependencyProperty.Register(nameof(ImageMaxWidth),
                                                                typeof(double),
                                                                typeof(WindowBanner),
                                                                new FrameworkPropertyMetadata(double.PositiveInfinity,
                                                                                              OnImageMaxWidthChanged));

            // Uses RoutedPropertyChangedEventHandler<double>, matching the double args built in
            // OnImageMaxWidthChanged; a handler of another generic type would fail to attach.
            ImageMaxWidthChangedEvent = EventManager.RegisterRoutedEvent(nameof(ImageMaxWidthChanged),
                                                                         RoutingStrategy.Bubble,
                                                                         typeof(RoutedPropertyChangedEventHandler<double>),
                                                                         typeof(WindowBanner));

            // Same default as ImageMaxWidth: infinity, meaning no height cap unless a caller sets
            // a finite value.
            ImageMaxHeightProperty = DependencyProperty.Register(nameof(ImageMaxHeight),
                                                                 typeof(double),
                                                                 typeof(WindowBanner),
                                                                 new FrameworkPropertyMetadata(double.PositiveInfinity,
                                                                                               OnImageMaxHeightChanged));

            // Bubbles like the other events; a parent handler can set e.Handled to true to stop it
            // from going further up.
            ImageMaxHeightChangedEvent = EventManager.RegisterRoutedEvent(nameof(ImageMaxHeightChanged),
                                                                          RoutingStrategy.Bubble,
                                                                          typeof(RoutedPropertyChangedEventHandler<double>),
                                                                          typeof(WindowBanner));

            // Brushes.Black is a frozen, shared brush, so all banners can use it as their default
            // without one altering another; assigning a new brush replaces it rather than
            // modifying it.
            LineBrushProperty = DependencyProperty.Register(nameof(LineBrush),
                                                            typeof(Brush),
                                                            typeof(WindowBanner),
                                                            new FrameworkPropertyMetadata(Brushes.Black,
                                                                                          OnLineBrushChanged));

            // Handlers receive Brush objects, and a brush with the same color but a different
            // instance still counts as a change, since equality here is by reference.
            LineBrushChangedEvent = EventManager.RegisterRoutedEvent(nameof(LineBrushChanged),
                                                                     RoutingStrategy.Bubble,
                                                                     typeof(RoutedPropertyChangedEventHandler<Brush>),
                                                                     typeof(WindowBanner));

            LineThicknessProperty = DependencyProperty.Register(nameof(LineThickness),
                                                                typeof(double),
                                                                typeof(WindowBanner),
                                                                new FrameworkPropertyMetadata(Convert.ToDouble(2),
                                                                                              OnLineThicknessChanged));

            // Order among these registrations is free, because defaults given at registration
            // never run the change callbacks.
            LineThicknessChangedEvent = EventManager.RegisterRoutedEvent(nameof(LineThicknessChanged),
                                                                         RoutingStrategy.Bubble,
                                                                         typeof(RoutedPropertyChangedEventHandler<double>),
                                                                         typeof(WindowBanner));

#pragma warning disable CS0612 // Type or member is obsolete
            // Makes WPF fetch the default style keyed by WindowBanner; since Control has no
            // visuals of its own, without this the banner would render nothing.
            DefaultStyleKeyProperty.OverrideMetadata(typeof(WindowBanner),
                                                     new FrameworkPropertyMetadata(typeof(WindowBanner)));
#pragma warning restore CS0612 // Type or member is obsolete
        }

        #endregion

        #region Propriétés

        #region ShowBanner

        /// <summary>
        /// Afficher ou non la bannière
        /// </summary>
        [Browsable(true)]
        [Category("WindowBanner")]
        [Bindable(true)]
        public bool ShowBanner
        {
            get
            {
                // The cast never meets null: the property is bool with a bool default.
                return (bool)GetValue(ShowBannerProperty);
            }
            set
            {
                // SetValue sets a local value, which takes precedence over values coming from
                // styles and templates.
                SetValue(ShowBannerProperty,
                         value);
            }
        }

        public static readonly DependencyProperty ShowBannerProperty;

        /// <summary>
        /// Adding through the CLR event calls AddHandler on this banner, so the handler is tied to
        /// this instance; handlers on ancestors use ShowBannerChangedEvent with AddHandler instead.
        /// </summary>
        public event RoutedPropertyChangedEventHandler<bool> ShowBannerChanged
        {
            add => AddHandler(ShowBannerChangedEvent,
                              value);

            remove => RemoveHandler(ShowBannerChangedEvent,
                                    value);
        }

        /// <summary>
        /// Public so XAML and other code can refer to the event, for example in
        /// EventManager.RegisterClassHandler or an EventSetter.
        /// </summary>
        public static readonly RoutedEvent ShowBannerChangedEvent;

        private static void OnShowBannerChanged(DependencyObject obj,
                                                DependencyPropertyChangedEventArgs args)
        {
            // The cast assumes the property is set only on WindowBanner instances, its registered
            // owner.
            WindowBanner source = (WindowBanner)obj;
            // Hiding the banner gives OldValue true, NewValue false and RoutedEvent
            // ShowBannerChangedEvent, which RaiseEvent uses to pick the route and handlers.
            RoutedPropertyChangedEventArgs<bool> e = new RoutedPropertyChangedEventArgs<bool>((bool)args.OldValue,
                                                                                              (bool)args.NewValue,
                                                                                              ShowBannerChangedEvent);
            // Routing through the instance method lets subclasses hook the change; the static
            // callback cannot be overridden.
            source.OnShowBannerChanged(e);
        }

        /// <summary>
        /// An override that omits the base call suppresses ShowBannerChanged entirely.
        /// </summary>
        protected virtual void OnShowBannerChanged(RoutedPropertyChangedEventArgs<bool> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #region Titre

        /// <summary>
        /// Titre de la bannière
        /// </summary>
        [Browsable(true)]
        [Category("WindowBanner")]
        [Bindable(true)]
        public string Titre
        {
            get
            {
                // Returns null if a caller set null; the cast passes null through.
                return (string)GetValue(TitreProperty);
            }
            set
            {
                SetValue(TitreProperty,
                         value);
            }
        }

        /// <summary>
        /// Identifier to use from code for SetValue, ClearValue, bindings and metadata overrides in
        /// subclasses.
        /// </summary>
        public static readonly DependencyProperty TitreProperty;

        public event RoutedPropertyChangedEventHandler<string> TitreChanged
        {
            add => AddHandler(TitreChangedEvent,
                              value);

            remove => RemoveHandler(TitreChangedEvent,
                                    value);
        }

        public static readonly RoutedEvent TitreChangedEvent;

        private static void OnTitreChanged(DependencyObject obj,
                                           DependencyPropertyChangedEventArgs args)
        {
            WindowBanner source = (WindowBanner)obj;
            // Direct casts keep null: clearing the title from "Clients" to null reports OldValue
            // "Clients" and NewValue null.
            RoutedPropertyChangedEventArgs<string> e = new RoutedPropertyChangedEventArgs<string>((string)args.OldValue,
                                                                                                  (string)args.NewValue,
                                                                                                  TitreChangedEvent);
            source.OnTitreChanged(e);
        }

        /// <summary>
        /// Called on each real change of Titre; subclasses may override, calling base to keep
        /// TitreChanged raised.
        /// </summary>
        protected virtual void OnTitreChanged(RoutedPropertyChangedEventArgs<string> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #region Description

        /// <summary>
        /// Description de la bannière
        /// </summary>
        [Browsable(true)]
        [Category("WindowBanner")]
        [Bindable(true)]
        public string Description
        {
            get
            {
                // May be null if set so; the placeholder applies only while no value has been set
                // from any source.
                return (string)GetValue(DescriptionProperty);
            }
            set
            {
                SetValue(DescriptionProperty,
                         value);
            }
        }

        public static readonly DependencyProperty DescriptionProperty;

        public event RoutedPropertyChangedEventHandler<string> DescriptionChanged
        {
            add => AddHandler(DescriptionChangedEvent,
                              value);

            remove => RemoveHandler(DescriptionChangedEvent,
                                    value);
        }

        public static readonly RoutedEvent DescriptionChangedEvent;

        private static void OnDescriptionChanged(DependencyObject obj,
                                                 DependencyPropertyChangedEventArgs args)
        {
            WindowBanner source = (WindowBanner)obj;
            // Unlike a Convert.ToString conversion, the cast leaves a null description as null in
            // the args, so handlers must allow for it.
            RoutedPropertyChangedEventArgs<string> e = new RoutedPropertyChangedEventArgs<string>((string)args.OldValue,
                                                                                                  (string)args.NewValue,
                                                                                                  DescriptionChangedEvent);
            source.OnDescriptionChanged(e);
        }

        /// <summary>
        /// Same override rule: without the base call DescriptionChanged does not fire.
        /// </summary>
        protected virtual void OnDescriptionChanged(RoutedPropertyChangedEventArgs<string> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #region Image

        /// <summary>
        /// Chemin de l'image dans la bannière
        /// </summary>
        [Browsable(true)]
        [Category("WindowBanner")]
        [Bindable(true)]
        public ImageSource Image
        {
            get
            {
                // Until Image is set locally, by a style or by a binding, this returns the default
                // image registered in the static constructor.
                return (ImageSource)GetValue(ImageProperty);
            }
            set
            {
                // Setting null stores null rather than restoring the default image;
                // ClearValue(ImageProperty) is what brings the default back.
                SetValue(ImageProperty,
                         value);
            }
        }

        public static readonly DependencyProperty ImageProperty;

        /// <summary>
        /// Attaching and detaching go through AddHandler and RemoveHandler, so removing a handler
        /// that was never attached does nothing.
        /// </summary>
        public event RoutedPropertyChangedEventHandler<ImageSource> ImageChanged
        {
            add => AddHandler(ImageChangedEvent,
                              value);

            remove => RemoveHandler(ImageChangedEvent,
                                    value);
        }

        public static readonly RoutedEvent ImageChangedEvent;

        private static void OnImageChanged(DependencyObject obj,
                                           DependencyPropertyChangedEventArgs args)
        {
            WindowBanner source = (WindowBanner)obj;
            // Both values are cast to ImageSource; replacing the default with another image
            // reports the default BitmapImage as OldValue.
            RoutedPropertyChangedEventArgs<ImageSource> e = new RoutedPropertyChangedEventArgs<ImageSource>((ImageSource)args.OldValue,
                                                                                                            (ImageSource)args.NewValue,
                                                                                                            ImageChangedEvent);
            source.OnImageChanged(e);
        }

        /// <summary>
        /// Subclasses overriding this to react to a new image should call base, or ImageChanged
        /// never reaches handlers.
        /// </summary>
        protected virtual void OnImageChanged(RoutedPropertyChangedEventArgs<ImageSource> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #region ImageMaxWidth

        /// <summary>
        /// Taille maximale de l'image dans la bannière
        /// </summary>
        [Browsable(true)]
        [Category("WindowBanner")]
        [Bindable(true)]
        public double ImageMaxWidth
        {
            get
            {
                // Unboxing cannot fail because only doubles can be stored: WPF rejects values of
                // any other type in SetValue.
                return (double)GetValue(ImageMaxWidthProperty);
            }
            set
            {
                SetValue(ImageMaxWidthProperty,
                         value);
            }
        }

        public static readonly DependencyProperty ImageMaxWidthProperty;

        public event RoutedPropertyChangedEventHandler<double> ImageMaxWidthChanged
        {
            add => AddHandler(ImageMaxWidthChangedEvent,
                              value);

            remove => RemoveHandler(ImageMaxWidthChangedEvent,
                                    value);
        }

        public static readonly RoutedEvent ImageMaxWidthChangedEvent;

        private static void OnImageMaxWidthChanged(DependencyObject obj,
                                                   DependencyPropertyChangedEventArgs args)
        {
            WindowBanner source = (WindowBanner)obj;
            // Narrowing from infinity to 48 gives OldValue PositiveInfinity and NewValue 48.
            RoutedPropertyChangedEventArgs<double> e = new RoutedPropertyChangedEventArgs<double>((double)args.OldValue,
                                                                                                  (double)args.NewValue,
                                                                                                  ImageMaxWidthChangedEvent);
            source.OnImageMaxWidthChanged(e);
        }

        protected virtual void OnImageMaxWidthChanged(RoutedPropertyChangedEventArgs<double> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #region ImageMaxHeight

        /// <summary>
        /// Hauteur maximale de l'image dans la bannière
        /// </summary>
        [Browsable(true)]
        [Category("WindowBanner")]
        [Bindable(true)]
        public double ImageMaxHeight
        {
            get
            {
                // Like the width limit, returns PositiveInfinity until set.
                return (double)GetValue(ImageMaxHeightProperty);
            }
            set
            {
                // No validation callback is registered, so negative or NaN values are stored as
                // given.
                SetValue(ImageMaxHeightProperty,
                         value);
            }
        }

        public static readonly DependencyProperty ImageMaxHeightProperty;

        public event RoutedPropertyChangedEventHandler<double> ImageMaxHeightChanged
        {
            add => AddHandler(ImageMaxHeightChangedEvent,
                              value);

            remove => RemoveHandler(ImageMaxHeightChangedEvent,
                                    value);
        }

        public static readonly RoutedEvent ImageMaxHeightChangedEvent;

        private static void OnImageMaxHeightChanged(DependencyObject obj,
                                                    DependencyPropertyChangedEventArgs args)
        {
            WindowBanner source = (WindowBanner)obj;
            RoutedPropertyChangedEventArgs<double> e = new RoutedPropertyChangedEventArgs<double>((double)args.OldValue,
                                                                                                  (double)args.NewValue,
                                                                                                  ImageMaxHeightChangedEvent);
            source.OnImageMaxHeightChanged(e);
        }

        /// <summary>
        /// Override to react to a new maximum height; keep the base call so ImageMaxHeightChanged
        /// still fires.
        /// </summary>
        protected virtual void OnImageMaxHeightChanged(RoutedPropertyChangedEventArgs<double> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #region LineBrush

        /// <summary>
        /// Couleur de la ligne
        /// </summary>
        [Browsable(true)]
        [Category("WindowBanner")]
        [Bindable(true)]
        public Brush LineBrush
        {
            get
            {
                // Returns Brushes.Black until a brush is set; the cast passes null through if a
                // caller stored null.
                return (Brush)GetValue(LineBrushProperty);
            }
            set
            {
                SetValue(LineBrushProperty,
                         value);
            }
        }

        public static readonly DependencyProperty LineBrushProperty;

        public event RoutedPropertyChangedEventHandler<Brush> LineBrushChanged
        {
            add => AddHandler(LineBrushChangedEvent,
                              value);

            remove => RemoveHandler(LineBrushChangedEvent,
                                    value);
        }

        public static readonly RoutedEvent LineBrushChangedEvent;

        private static void OnLineBrushChanged(DependencyObject obj,
                                               DependencyPropertyChangedEventArgs args)
        {
            WindowBanner source = (WindowBanner)obj;
            // Switching from the default to Brushes.Red reports OldValue Brushes.Black and
            // NewValue Brushes.Red; both are brush instances, not colors.
            RoutedPropertyChangedEventArgs<Brush> e = new RoutedPropertyChangedEventArgs<Brush>((Brush)args.OldValue,
                                                                                                (Brush)args.NewValue,
                                                                                                LineBrushChangedEvent);
            source.OnLineBrushChanged(e);
        }

        protected virtual void OnLineBrushChanged(RoutedPropertyChangedEventArgs<Brush> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #region LineThickness

        /// <summary>
        /// Epaisseur de la ligne
        /// </summary>
        [Browsable(true)]
        [Category("WindowBanner")]
        [Bindable(true)]
        public double LineThickness
        {
            get
            {
                // Returns 2.0 until set; the cast relies on the double-typed default registered in
                // the static constructor.
                return (double)GetValue(LineThicknessProperty);
            }
            set
            {
                SetValue(LineThicknessProperty,
                         value);
            }
        }

        public static readonly DependencyProperty LineThicknessProperty;

        public event RoutedPropertyChangedEventHandler<double> LineThicknessChanged
        {
            add => AddHandler(LineThicknessChangedEvent,
                              value);

            remove => RemoveHandler(LineThicknessChangedEvent,
                                    value);
        }

        public static readonly RoutedEvent LineThicknessChangedEvent;

        private static void OnLineThicknessChanged(DependencyObject obj,
                                                   DependencyPropertyChangedEventArgs args)
        {
            WindowBanner source = (WindowBanner)obj;
            // Raising the thickness from the default 2 to 4 reports OldValue 2.0 and NewValue 4.0.
            RoutedPropertyChangedEventArgs<double> e = new RoutedPropertyChangedEventArgs<double>((double)args.OldValue,
                                                                                                  (double)args.NewValue,
                                                                                                  LineThicknessChangedEvent);
            source.OnLineThicknessChanged(e);
        }

        /// <summary>
        /// Last of the eight change hooks; like the others it only raises the routed event, so
        /// behavior on change belongs in an override that calls base.
        /// </summary>
        protected virtual void OnLineThicknessChanged(RoutedPropertyChangedEventArgs<double> args)
        {
            RaiseEvent(args);
        }

        #endregion

        #endregion
    }
}
