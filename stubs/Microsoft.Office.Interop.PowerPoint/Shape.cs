// Stands in for PowerPoint's Shape (Microsoft.Office.Interop.PowerPoint): an in-memory shape on a slide of the stand-in.
using Microsoft.Office.Core;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.PowerPoint
{
    /// <summary>
    /// Only the members listed here can be called; each DispId must equal PowerPoint's own id, or
    /// the call reaches the wrong member.
    /// </summary>
    [Guid("91493479-5A91-11CF-8700-00AA0060263B")]
    [JsonObject(MemberSerialization.OptIn)]
    public class Shape
    {
        [DispId(100)]
        public Microsoft.Office.Interop.PowerPoint.Adjustments Adjustments => _adj ??= new Adjustments();
        [JsonProperty("Adj")] Adjustments _adj;

        // A group's items move and scale with it.
        [DispId(109)]
        public float Height { get => _h; set { foreach (var c in Children) { c.Top = _t + (c.Top - _t) * value / _h; c.Height *= value / _h; } _h = value; } }

        [DispId(111)]
        public float Left { get => _l; set { foreach (var c in Children) c.Left += value - _l; _l = value; } }
        [JsonProperty("Left")] float _l;
        [JsonProperty("Top")] float _t;
        [JsonProperty("Width")] float _w;
        [JsonProperty("Height")] float _h;

        /// <summary>
        /// This takes the tri-state rather than bool, so pass msoTrue (-1) or msoFalse (0).
        /// </summary>
        [DispId(113), JsonProperty]
        public MsoTriState LockAspectRatio { get; set; }

        /// <summary>
        /// The name is marshalled as a COM BSTR in both directions.
        /// </summary>
        [DispId(115), JsonProperty]
        public string Name { get; set; }

        [DispId(123)]
        public float Top { get => _t; set { foreach (var c in Children) c.Top += value - _t; _t = value; } }

        /// <summary>
        /// Width ignores LockAspectRatio in this stub, unlike PowerPoint, which also rescales
        /// Height in proportion when LockAspectRatio is msoTrue.
        /// </summary>
        [DispId(128)]
        public float Width { get => _w; set { foreach (var c in Children) { c.Left = _l + (c.Left - _l) * value / _w; c.Width *= value / _w; } _w = value; } }

        /// <summary>
        /// The Id is read-only and is assigned by PowerPoint.
        /// </summary>
        [DispId(139), JsonProperty]
        public int Id { get; internal set; }

        /// <summary>
        /// Type can be set in this stub, unlike PowerPoint, where Shape.Type is read-only and
        /// follows from how the shape was made.
        /// </summary>
        [JsonProperty] public MsoShapeType Type { get; set; } = MsoShapeType.msoAutoShape;
        [JsonProperty] public MsoAutoShapeType AutoShapeType { get; set; } = MsoAutoShapeType.msoShapeRectangle;
        [JsonProperty] public float Rotation { get; set; }
        [JsonProperty] public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        [JsonProperty] public MsoTriState HorizontalFlip { get; set; }
        [JsonProperty] public MsoTriState VerticalFlip { get; set; }
        [JsonProperty] public string AlternativeText { get; set; } = "";
        [JsonProperty] public string Title { get; set; } = "";
        /// <summary>
        /// Connector can be set in this stub, unlike PowerPoint, where it is read-only.
        /// </summary>
        [JsonProperty] public MsoTriState Connector { get; set; }
        [JsonProperty] public FillFormat Fill { get; private set; } = new FillFormat();
        [JsonProperty] public LineFormat Line { get; private set; } = new LineFormat();
        [JsonProperty] public TextFrame TextFrame { get; private set; } = new TextFrame();
        [JsonProperty] public Tags Tags { get; private set; } = new Tags();
        [JsonProperty] public ShadowFormat Shadow { get; private set; } = new ShadowFormat();
        [JsonProperty] public ThreeDFormat ThreeD { get; private set; } = new ThreeDFormat();
        [JsonProperty] public EffectFormat Glow { get; private set; } = new EffectFormat();
        [JsonProperty] public EffectFormat Reflection { get; private set; } = new EffectFormat();
        [JsonProperty] public ConnectorFormat ConnectorFormat { get; private set; } = new ConnectorFormat();
        [JsonProperty("Items")] internal List<Shape> Children = new List<Shape>();

        internal Slide Slide;
        internal Shape Group;
        public object Parent => Slide;
        public Application Application => Slide?.Application;
        public TextFrame2 TextFrame2 => new TextFrame2View(TextFrame);
        public MsoTriState HasTextFrame => Type == MsoShapeType.msoLine || Connector == MsoTriState.msoTrue || Type == MsoShapeType.msoGroup ? MsoTriState.msoFalse : MsoTriState.msoTrue;
        public GroupShapes GroupItems => Type == MsoShapeType.msoGroup ? new GroupShapes(Children) : throw new COMException("This member can only be accessed for a group.");
        public Shape ParentGroup => Group ?? throw new COMException("The shape is not in a group.");
        public int ZOrderPosition => Siblings.IndexOf(this) + 1;
        List<Shape> Siblings => Group != null ? Group.Children : Slide.Items;

        internal IEnumerable<Shape> SelfAndChildren() => new[] { this }.Concat(Children.SelectMany(c => c.SelfAndChildren()));

        public void Delete()
        {
            Siblings.Remove(this);
            if (Group != null && Group.Children.Count < 2) Group.Ungroup();
            Slide?.Presentation?.Window.Selected.Remove(this);
        }

        public void Select(MsoTriState Replace = MsoTriState.msoTrue) => Slide.Presentation.Window.SelectShapes(new[] { this }, Replace != MsoTriState.msoFalse);

        public void ZOrder(MsoZOrderCmd ZOrderCmd)
        {
            var list = Siblings; int i = list.IndexOf(this);
            list.RemoveAt(i);
            switch (ZOrderCmd)
            {
                case MsoZOrderCmd.msoBringToFront: list.Add(this); break;
                case MsoZOrderCmd.msoSendToBack: list.Insert(0, this); break;
                case MsoZOrderCmd.msoBringForward: list.Insert(Math.Min(i + 1, list.Count), this); break;
                default: list.Insert(Math.Max(i - 1, 0), this); break;
            }
        }

        public void Flip(MsoFlipCmd FlipCmd)
        {
            if (FlipCmd == MsoFlipCmd.msoFlipHorizontal) HorizontalFlip = HorizontalFlip == MsoTriState.msoTrue ? MsoTriState.msoFalse : MsoTriState.msoTrue;
            else VerticalFlip = VerticalFlip == MsoTriState.msoTrue ? MsoTriState.msoFalse : MsoTriState.msoTrue;
        }

        public void IncrementLeft(float Increment) => Left += Increment;
        public void IncrementTop(float Increment) => Top += Increment;

        /// <summary>
        /// Copy keeps a clone in the application's Clipboard list, unlike PowerPoint, which puts
        /// the shape on the system clipboard.
        /// </summary>
        public void Copy() => Slide.Application.Clipboard = new List<Shape> { Clone() };

        // Format painter: fill, line, effects and font are kept by the application until Apply.
        (string, object)[] FormatParts => new (string, object)[] { ("Fill", Fill), ("Line", Line), ("Shadow", Shadow), ("ThreeD", ThreeD), ("Glow", Glow), ("Reflection", Reflection), ("Font", TextFrame.TextRange.Font) };

        public void PickUp()
        {
            if (Type == MsoShapeType.msoGroup) throw new COMException("PickUp cannot be used on a group.");
            Slide.Application.Format = FormatParts.ToDictionary(p => p.Item1, p => JsonConvert.SerializeObject(p.Item2));
        }

        public void Apply()
        {
            var f = Slide.Application.Format ?? throw new COMException("No format has been picked up.");
            foreach (var p in FormatParts) JsonConvert.PopulateObject(f[p.Item1], p.Item2, new JsonSerializerSettings { ObjectCreationHandling = ObjectCreationHandling.Replace });
        }

        public ShapeRange Duplicate()
        {
            var c = Slide.Shapes.Add(Clone());
            c.Left += 10; c.Top += 10;
            return new ShapeRange(new List<Shape> { c });
        }

        public ShapeRange Ungroup()
        {
            if (Type != MsoShapeType.msoGroup) throw new COMException("This member can only be accessed for a group.");
            int i = Siblings.IndexOf(this);
            Siblings.InsertRange(i, Children);
            Siblings.Remove(this);
            foreach (var c in Children) c.Group = Group;
            return new ShapeRange(Children.ToList());
        }

        internal Shape Clone()
        {
            var c = JsonConvert.DeserializeObject<Shape>(JsonConvert.SerializeObject(this));
            c.Attach(null, null);
            foreach (var x in c.SelfAndChildren()) x.Id = 0;
            return c;
        }

        internal void Attach(Slide slide, Shape group)
        {
            Slide = slide; Group = group;
            ConnectorFormat.Owner = this;
            foreach (var c in Children) c.Attach(slide, this);
        }

        // Bounds of a group follow its items, as in PowerPoint.
        internal void FitToChildren()
        {
            if (Children.Count == 0) return;
            float l = Children.Min(c => c.Left), t = Children.Min(c => c.Top);
            _w = Children.Max(c => c.Left + c.Width) - l; _h = Children.Max(c => c.Top + c.Height) - t;
            _l = l; _t = t;
        }
    }
}
