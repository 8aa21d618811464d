// Stand-in for Visual WebGUI's client script, which is not to be had here: only the VWG.Events members that
// the page calls. RaiseEvents raises the events created since its last call, as one console line each.
var VWG = { Events: {
    created: [],
    CreateEvent: function (id, type) {
        var objEvent = { id: id, type: type, attributes: {} };
        this.created.push(objEvent);
        return objEvent;
    },
    SetEventAttribute: function (objEvent, name, value) { objEvent.attributes[name] = value; },
    RaiseEvents: function () {
        this.created.splice(0).forEach(function (objEvent) { console.log("VWG event " + JSON.stringify(objEvent)); });
    }
} };
