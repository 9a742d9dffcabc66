using System;
using System.Xml;
using  Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public partial class SymbolInstance : LayerDefinitionObject
    {
        #region "Member Variables"      

        //default value and _required variables for all optional properties
        //of the Resource Identifier
        private bool _ResourceId_Required;
        /// <summary>
        /// An empty ResourceId equals this default, so it is left out of the output unless
        /// _ResourceId_Required is set.
        /// </summary>
        private string _ResourceId_Default = "";
        private string _ResourceId = "";

        /// <summary>
        /// Either definition may be null; a null child is simply not written by AddToDom.
        /// </summary>
        private SimpleSymbolDefinition _SimpleSymbolDefinition;
        private CompoundSymbolDefinition _CompoundSymbolDefinition;
        //default value and _required variables for all optional properties
        //of the  Scale X factor     
        private bool _ScaleX_Required;
        /// <summary>
        /// Scale and offset values are kept as the literal text read from XML, so "1" and "1.0"
        /// compare as different and "1" is written back out.
        /// </summary>
        private string _ScaleX_Default = "1.0";
        private string _ScaleX = "1.0";
        private ParameterOverrides _ParameterOverrides;

        //default value and _required variables for all optional properties
        //of the  Scale Y factor     
        private bool _ScaleY_Required;
        private string _ScaleY_Default = "1.0";
        private string _ScaleY = "1.0";

        //default value and _required variables for all optional properties
        //of the X Insertion offset    
        private bool _InsertionOffsetX_Required;
        private string _InsertionOffsetX_Default = "0.0";
        private string _InsertionOffsetX = "0.0";

        //default value and _required variables for all optional properties
        //of the Y Insertion offset  
        private bool _InsertionOffsetY_Required;
        private string _InsertionOffsetY_Default = "0.0";
        private string _InsertionOffsetY = "0.0";

        //default value and _required variables for all optional properties
        //of the SizeContext    
        private bool _SizeContext_Required;
        /// <summary>
        /// Enum properties are written with ToString and read with Enum.Parse, so the element text
        /// must match a member name exactly.
        /// </summary>
        private SizeContext _SizeContext_Default = SizeContext.DeviceUnits;
        private SizeContext _SizeContext = SizeContext.DeviceUnits;

        //default value and _required variables for all optional properties
        //of the Scale DrawLast    
        private bool _DrawLast_Required;
        /// <summary>
        /// The flag properties are strings, not bools: "False" differs from the default "false" and
        /// would be written back.
        /// </summary>
        private string _DrawLast_Default = "false";
        private string _DrawLast = "false";

        //default value and _required variables for all optional properties
        //of the CheckExclusionRegion    
        private bool _CheckExclusionRegion_Required;
        private string _CheckExclusionRegion_Default = "false";
        private string _CheckExclusionRegion = "false";
        //default value and _required variables for all optional properties
        //of the Scale AddToExclusionRegion    
        private bool _AddToExclusionRegion_Required;
        private string _AddToExclusionRegion_Default = "false";
        private string _AddToExclusionRegion = "false";

        //default value and _required variables for all optional properties
        //of the  PositioningAlgorithm    
        private bool _PositioningAlgorithm_Required;
        /// <summary>
        /// An empty algorithm name matches the default and is omitted from the output.
        /// </summary>
        private string _PositioningAlgorithm_Default = "";
        private string _PositioningAlgorithm = "";

        //default value and _required variables for all optional properties
        //of the  RenderingPass    
        private bool _RenderingPass_Required;
        /// <summary>
        /// RenderingPass is compared as text, so "00" is not treated as the default "0".
        /// </summary>
        private string _RenderingPass_Default = "0";
        private string _RenderingPass = "0";

        //default value and _required variables for all optional properties
        //of the  Usage context    
        private bool _UsageContext_Required;
        private UsageContextType _UsageContext_Default = UsageContextType.Unspecified;
        private UsageContextType _UsageContext = UsageContextType.Unspecified;

        //default value and _required variables for all optional properties
        //of the  Usage Geometry constext  
        private bool _GeometryContext_Required;
        private GeometryContextType _GeometryContext_Default = GeometryContextType.Unspecified;
        private GeometryContextType _GeometryContext = GeometryContextType.Unspecified;

        //default value and _required variables for all optional properties
        //of the Reserved for third-party extensions.   
        private bool _ExtendedData1_Required;
        /// <summary>
        /// ExtendedData1 has no separate default field; AddExtendedData1ToDom compares it against
        /// the empty string directly.
        /// </summary>
        private string _ExtendedData1 = "";        
       
        #endregion
        #region "Constructors"
        //No default value constructor
        public SymbolInstance()
        {
        }

        //Constructs the complex object from a DOM node
        public SymbolInstance(XmlNode node) : base(node) 
        {
            // Child elements are visited in document order; a name that matches no case is skipped
            // without error.
            XmlNode currentNode = node.FirstChild;

            while (currentNode != null)
            {
                // When the same element name appears twice, the later one wins because each setter
                // overwrites the earlier value.
                switch (currentNode.Name)
                {
                    //For each property call the associated parse method
                    case "ResourceId" :
                        // This goes through the public setter, so a PropertyChanged notification
                        // fires for every element parsed.
                        this.CreateResourceId(currentNode);
                        break;
                    case "SimpleSymbolDefinition":
                        // Assigning through the setter also subscribes this object to the child's
                        // ModelChanged events.
                        this.CreateSimpleSymbolDefinition(currentNode);
                        break;
                    case "CompoundSymbolDefinition":
                        this.CreateCompoundSymbolDefinition(currentNode);
                        break;

                    case "ParameterOverrides":
                        this.CreateParameterOverrides(currentNode);
                        break;

                    case "ScaleX" :
                        this.CreateScaleX(currentNode);
                        break;
                    case "ScaleY" :
                        this.CreateScaleY(currentNode);
                        break;
                    case "InsertionOffsetX":
                        this.CreateInsertionOffsetX(currentNode);
                        break;
                    case "InsertionOffsetY":
                        this.CreateInsertionOffsetY(currentNode);
                        break;
                    case "SizeContext":
                        this.CreateSizeContext(currentNode);
                        break;

                    case "DrawLast":
                        this.CreateDrawLast(currentNode);
                        break;

                    case "CheckExclusionRegion":
                        this.CreateCheckExclusionRegion(currentNode);
                        break;

                    case "AddToExclusionRegion":
                        this.CreateAddToExclusionRegion(currentNode);
                        break;
                        
                    case "PositioningAlgorithm":
                        this.CreatePositioningAlgorithm(currentNode);
                        break;
                        
                    case "RenderingPass":
                        this.CreateRenderingPass(currentNode);
                        break;
            
                    case "UsageContext":
                        this.CreateUsageContext(currentNode);
                        break;
                        
                    case "GeometryContext":
                        this.CreateGeometryContext(currentNode);
                        break;
                        
                    case "ExtendedData1":
                        this.CreateExtendedData1(currentNode);
                        break;
                }

                //when done with the current node, go to the next one
                currentNode = currentNode.NextSibling;
            };
        }

        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            // Creating an empty ParameterOverrides here means AddToDom writes a ParameterOverrides
            // element even when it holds no overrides.
            this.ParameterOverrides = new ParameterOverrides();
        }
        #endregion

        #region "AddToDom method"
        //Adds the complex object and all of its properites to the parent node
        public override void AddToDom(XmlDocument doc, XmlElement node)    
        {
            //add all of the Properties
            this.AddResourceIdToDom(doc, node, "ResourceId");
            // Children are written in this fixed order, and a parser that expects schema order
            // depends on it.
            this.AddSimpleSymbolDefinitionToDom(doc, node, "SimpleSymbolDefinition");
            this.AddCompoundSymbolDefinitionToDom(doc, node, "CompoundSymbolDefinition");
            this.AddParameterOverridesToDom(doc,node,"ParameterOverrides");            

            
            this.AddScaleXToDom(doc, node, "ScaleX");
            this.AddScaleYToDom(doc, node, "ScaleY");
            this.AddInsertionOffsetXToDom(doc, node, "InsertionOffsetX");
            this.AddInsertionOffsetYToDom(doc, node, "InsertionOffsetY");
            this.AddSizeContextToDom(doc, node, "SizeContext");
            this.AddDrawLastToDom(doc, node, "DrawLast");
            this.AddCheckExclusionRegionToDom(doc, node, "CheckExclusionRegion");
            this.AddAddToExclusionRegionToDom(doc, node, "AddToExclusionRegion");
            this.AddPositioningAlgorithmToDom(doc, node, "PositioningAlgorithm");
            this.AddRenderingPassToDom(doc, node, "RenderingPass");
            this.AddUsageContextToDom(doc, node, "UsageContext");
            this.AddGeometryContextToDom(doc, node, "GeometryContext");       
            // ExtendedData1 is written last so it follows every other child element.
            this.AddExtendedData1ToDom(doc, node, "ExtendedData1");            
        }

        #endregion

        #region "Clone Method"
        //returns a deep copy of the complex type
        public override LayerDefinitionObject Clone()
        {
            //create a temp XML document to write to
            XmlDocument doc = new XmlDocument();

            //create the root element and add it to the XmlDocument
            XmlElement node = doc.CreateElement("SymbolInstance","");

            // The root must be attached to the document before AddToDom runs, so the child
            // elements get a parent that belongs to doc.
            doc.AppendChild(node);

            //add this object's node to the document
            this.AddToDom(doc,node);

            //return a new instance from this node
            return new SymbolInstance(node);
        }
        #endregion

              
        #region "ResourceId Properties"
        public string ResourceId
        {
            get {return _ResourceId;}
            set 
            {
                this._ResourceId = value;
                this.OnPropertyChanged("ResourceId");                
            }
        }

        //adds ResourceId to the DOM
        private void AddResourceIdToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._ResourceId_Required || this._ResourceId != this._ResourceId_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._ResourceId.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the ResourceId node, and creates an object from it.   
        private void CreateResourceId(XmlNode node)
        {
           this.ResourceId = node.InnerText;
        }
        #endregion

        #region "SimpleSymbolDefinition Properties"
        public SimpleSymbolDefinition SimpleSymbolDefinition
        {
 	        get 
	        { 
		         return _SimpleSymbolDefinition;
	        }
	        set 
	        { 
                // Unsubscribe from the old child before replacing it; otherwise a discarded child
                // would keep raising change events on this object.
                if (_SimpleSymbolDefinition != null)
                    _SimpleSymbolDefinition.ModelChanged -= this.OnChildModelChanged;

        		_SimpleSymbolDefinition = value;
                this.OnPropertyChanged("SimpleSymbolDefinition");

                // Re-subscribe only when non-null; assigning null detaches the child, and the
                // element is then omitted from the output.
                if (_SimpleSymbolDefinition != null)
                    _SimpleSymbolDefinition.ModelChanged += this.OnChildModelChanged;
	        }
        }

        //adds the SimpleSymbolDefinition to the DOM
        private void AddSimpleSymbolDefinitionToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //only write these if the the parent object is not null or 
             //the parent is required in some situations
            if (_SimpleSymbolDefinition != null)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //add the node to the parent
                 parent.AppendChild(node);

                 // The element is appended before the child fills it in, so the child writes into
                 // a node that is already part of the tree.
                 _SimpleSymbolDefinition.AddToDom(doc, node);
             }
         }

        //parses the node, and creates an object from it.   
        private void CreateSimpleSymbolDefinition(XmlNode node)
        {
           this.SimpleSymbolDefinition = new SimpleSymbolDefinition(node);
        }
        #endregion
        #region "CompoundSymbolDefinition Properties"
        public CompoundSymbolDefinition CompoundSymbolDefinition
        {
 	        get 
	        { 
		         return _CompoundSymbolDefinition;
	        }
	        set 
	        { 
                if (_CompoundSymbolDefinition != null)
                    _CompoundSymbolDefinition.ModelChanged -= this.OnChildModelChanged;

        		_CompoundSymbolDefinition = value;
                this.OnPropertyChanged("CompoundSymbolDefinition");

                if (_CompoundSymbolDefinition != null)
                    _CompoundSymbolDefinition.ModelChanged += this.OnChildModelChanged;
	        }
        }

        //adds the CompoundSymbolDefinition to the DOM
        private void AddCompoundSymbolDefinitionToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //only write these if the the parent object is not null or 
             //the parent is required in some situations
            if (_CompoundSymbolDefinition != null)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //add the node to the parent
                 parent.AppendChild(node);

                 _CompoundSymbolDefinition.AddToDom(doc, node);
             }
         }

        //parses the node, and creates an object from it.   
        private void CreateCompoundSymbolDefinition(XmlNode node)
        {
           this.CompoundSymbolDefinition = new CompoundSymbolDefinition(node);
        }
        #endregion 

        #region "ParameterOverrides Properties"
        public ParameterOverrides ParameterOverrides
        {
 	        get 
	        { 
		         return _ParameterOverrides;
	        }
	        set 
	        { 
                if (_ParameterOverrides != null)
                    _ParameterOverrides.ModelChanged -= this.OnChildModelChanged;

        		_ParameterOverrides = value;
                this.OnPropertyChanged("ParameterOverrides");

                if (_ParameterOverrides != null)
                    _ParameterOverrides.ModelChanged += this.OnChildModelChanged;
	        }
        }

        //adds ParameterOverrides to the DOM
        private void AddParameterOverridesToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //only write these if the the parent object is not null or 
             //the parent is required in some situations
            if (_ParameterOverrides != null)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //add the node to the parent
                 parent.AppendChild(node);

                 _ParameterOverrides.AddToDom(doc, node);
             }
         }

        //parses the node, and creates an object from it.   
        private void CreateParameterOverrides(XmlNode node)
        {
           this.ParameterOverrides = new ParameterOverrides(node);
        }
        #endregion

        #region "ScaleX Properties"
        public string ScaleX
        {
            get {return _ScaleX;}
            set 
            {
                this._ScaleX = value;
                this.OnPropertyChanged("ScaleX");                
            }
        }

        //adds ScaleX to the DOM
        private void AddScaleXToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._ScaleX_Required || this._ScaleX != this._ScaleX_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._ScaleX.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the ScaleX node, and creates an object from it.   
        private void CreateScaleX(XmlNode node)
        {
           this.ScaleX = node.InnerText;
        }
        #endregion
        #region "ScaleY Properties"
        public string ScaleY
        {
            get {return _ScaleY;}
            set 
            {
                this._ScaleY = value;
                this.OnPropertyChanged("ScaleY");                
            }
        }

        //adds ScaleY to the DOM
        private void AddScaleYToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._ScaleY_Required || this._ScaleY != this._ScaleY_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._ScaleY.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the ScaleY node, and creates an object from it.   
        private void CreateScaleY(XmlNode node)
        {
           this.ScaleY = node.InnerText;
        }
        #endregion
        #region "InsertionOffsetX Properties"
        public string InsertionOffsetX
        {
            get {return _InsertionOffsetX;}
            set 
            {
                this._InsertionOffsetX = value;
                this.OnPropertyChanged("InsertionOffsetX");                
            }
        }

        //adds InsertionOffsetX to the DOM
        private void AddInsertionOffsetXToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._InsertionOffsetX_Required || this._InsertionOffsetX != this._InsertionOffsetX_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._InsertionOffsetX.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the InsertionOffsetX node, and creates an object from it.   
        private void CreateInsertionOffsetX(XmlNode node)
        {
           this.InsertionOffsetX = node.InnerText;
        }
        #endregion
        #region "InsertionOffsetY Properties"
        public string InsertionOffsetY
        {
            get {return _InsertionOffsetY;}
            set 
            {
                this._InsertionOffsetY = value;
                this.OnPropertyChanged("InsertionOffsetY");                
            }
        }

        //adds InsertionOffsetY to the DOM
        private void AddInsertionOffsetYToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._InsertionOffsetY_Required || this._InsertionOffsetY != this._InsertionOffsetY_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._InsertionOffsetY.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the InsertionOffsetY node, and creates an object from it.   
        private void CreateInsertionOffsetY(XmlNode node)
        {
           this.InsertionOffsetY = node.InnerText;
        }
        #endregion
        #region "SizeContext Properties"
        public SizeContext SizeContext
        {
            get {return _SizeContext;}
            set 
            {
                this._SizeContext = value;
                this.OnPropertyChanged("SizeContext");                
            }
        }

        //adds SizeContext to the DOM
        private void AddSizeContextToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._SizeContext_Required || this._SizeContext != this._SizeContext_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._SizeContext.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the SizeContext node, and creates an object from it.   
        private void CreateSizeContext(XmlNode node)
        {
           // Enum.Parse throws an ArgumentException when the text is not a SizeContext member
           // name, which aborts the whole constructor.
           this.SizeContext = (SizeContext)Enum.Parse(this._SizeContext.GetType(), node.InnerText);;
        }
        #endregion
        #region "DrawLast Properties"
        public string DrawLast
        {
            get {return _DrawLast;}
            set 
            {
                this._DrawLast = value;
                this.OnPropertyChanged("DrawLast");                
            }
        }

        //adds DrawLast to the DOM
        private void AddDrawLastToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._DrawLast_Required || this._DrawLast != this._DrawLast_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._DrawLast.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the DrawLast node, and creates an object from it.   
        private void CreateDrawLast(XmlNode node)
        {
           this.DrawLast = node.InnerText;
        }
        #endregion
        #region "CheckExclusionRegion Properties"
        public string CheckExclusionRegion
        {
            get {return _CheckExclusionRegion;}
            set 
            {
                this._CheckExclusionRegion = value;
                this.OnPropertyChanged("CheckExclusionRegion");                
            }
        }

        //adds CheckExclusionRegion to the DOM
        private void AddCheckExclusionRegionToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._CheckExclusionRegion_Required || this._CheckExclusionRegion != this._CheckExclusionRegion_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._CheckExclusionRegion.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the CheckExclusionRegion node, and creates an object from it.   
        private void CreateCheckExclusionRegion(XmlNode node)
        {
           this.CheckExclusionRegion = node.InnerText;
        }
        #endregion
        #region "AddToExclusionRegion Properties"
        public string AddToExclusionRegion
        {
            get {return _AddToExclusionRegion;}
            set 
            {
                this._AddToExclusionRegion = value;
                this.OnPropertyChanged("AddToExclusionRegion");                
            }
        }

        //adds AddToExclusionRegion to the DOM
        private void AddAddToExclusionRegionToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._AddToExclusionRegion_Required || this._AddToExclusionRegion != this._AddToExclusionRegion_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._AddToExclusionRegion.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the AddToExclusionRegion node, and creates an object from it.   
        private void CreateAddToExclusionRegion(XmlNode node)
        {
           this.AddToExclusionRegion = node.InnerText;
        }
        #endregion
        #region "PositioningAlgorithm Properties"
        public string PositioningAlgorithm
        {
            get {return _PositioningAlgorithm;}
            set 
            {
                this._PositioningAlgorithm = value;
                this.OnPropertyChanged("PositioningAlgorithm");                
            }
        }

        //adds PositioningAlgorithm to the DOM
        private void AddPositioningAlgorithmToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._PositioningAlgorithm_Required || this._PositioningAlgorithm != this._PositioningAlgorithm_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._PositioningAlgorithm.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the PositioningAlgorithm node, and creates an object from it.   
        private void CreatePositioningAlgorithm(XmlNode node)
        {
            this.PositioningAlgorithm = node.InnerText;
        }
        #endregion
        #region "RenderingPass Properties"
        public string RenderingPass
        {
            get {return _RenderingPass;}
            set 
            {
                this._RenderingPass = value;
                this.OnPropertyChanged("RenderingPass");                
            }
        }

        //adds RenderingPass to the DOM
        private void AddRenderingPassToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._RenderingPass_Required || this._RenderingPass != this._RenderingPass_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._RenderingPass.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the RenderingPass node, and creates an object from it.   
        private void CreateRenderingPass(XmlNode node)
        {
           this.RenderingPass = node.InnerText;
        }
        #endregion
        #region "UsageContext Properties"
        public UsageContextType UsageContext
        {
            get {return _UsageContext;}
            set 
            {
                this._UsageContext = value;
                this.OnPropertyChanged("UsageContext");                
            }
        }

        //adds UsageContext to the DOM
        private void AddUsageContextToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._UsageContext_Required || this._UsageContext != this._UsageContext_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._UsageContext.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the UsageContext node, and creates an object from it.   
        private void CreateUsageContext(XmlNode node)
        {
           // Unknown or misspelled text throws here instead of falling back to
           // UsageContextType.Unspecified.
           this.UsageContext = (UsageContextType)Enum.Parse(this._UsageContext.GetType(), node.InnerText);;
        }
        #endregion
        #region "GeometryContext Properties"
        public GeometryContextType GeometryContext
        {
            get {return _GeometryContext;}
            set 
            {
                this._GeometryContext = value;
                this.OnPropertyChanged("GeometryContext");                
            }
        }

        //adds GeometryContext to the DOM
        private void AddGeometryContextToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._GeometryContext_Required || this._GeometryContext != this._GeometryContext_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._GeometryContext.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the GeometryContext node, and creates an object from it.   
        private void CreateGeometryContext(XmlNode node)
        {
           // Any value that is not a GeometryContextType member name throws here and stops
           // construction.
           this.GeometryContext = (GeometryContextType)Enum.Parse(this._GeometryContext.GetType(), node.InnerText);;
        }
        #endregion
        #region "ExtendedData1 Properties"
        public string ExtendedData1
        {
            get {return _ExtendedData1;}
            set 
            {
                this._ExtendedData1 = value;
                this.OnPropertyChanged("ExtendedData1");                
            }
        }

        //adds ExtendedData1 to the DOM
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._ExtendedData1_Required || this._ExtendedData1 != "")
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerXml = this._ExtendedData1.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the ExtendedData1 node, and creates an object from it.   
        private void CreateExtendedData1(XmlNode node)
        {
           // InnerXml keeps nested markup, so extension data made of child elements survives the
           // round trip.
           this.ExtendedData1 = node.InnerXml;
        }
        #endregion
    }
}
