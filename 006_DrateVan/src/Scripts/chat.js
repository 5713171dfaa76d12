// The live chat, the operator's side (Admin/ChatRoom) and the visitor's (the store's layout):
// SignalR's long-polling protocol over the hub route (data-hub, "signalr") to ChatHub. It joins,
// shows each message the hub sends (addMessage), sends a visitor's messages, answers a visitor and
// reads a visitor's stored conversations (GetHistory).
(function () {
    var room = document.getElementById("chat"), hub = room.getAttribute("data-hub");
    var token, cursor = "", call = 0, data = encodeURIComponent(JSON.stringify([{ name: "chathub" }]));

    function log(text) {
        var line = document.createElement("div");
        line.textContent = text;
        room.querySelector(".log").appendChild(line);
    }

    function request(method, path, body, done) {
        var xhr = new XMLHttpRequest();
        xhr.open(method, hub + path + "&clientProtocol=1.2&connectionData=" + data + (token ? "&connectionToken=" + encodeURIComponent(token) : ""));
        xhr.setRequestHeader("Content-Type", "application/x-www-form-urlencoded");
        xhr.onload = function () {
            if (xhr.status !== 200) {
                log("The live chat is not available (" + xhr.status + " " + xhr.responseText + ").");
                return;
            }
            done(xhr.responseText ? JSON.parse(xhr.responseText) : {});
        };
        xhr.onerror = function () { log("The live chat is not available."); };
        xhr.send(body);
    }

    function receive(answer) {
        cursor = answer.C || cursor;
        (answer.M || []).forEach(function (message) {
            if (message.M === "addMessage") log(message.A[0] + ": " + message.A[1]);
        });
        request("POST", "/poll?transport=longPolling&messageId=" + encodeURIComponent(cursor), null, receive);
    }

    function invoke(method, args, done) {
        request("POST", "/send?transport=longPolling", "data=" + encodeURIComponent(JSON.stringify({ H: "chathub", M: method, A: args, I: call++ })),
            function (answer) { if (done) done(answer.R); });
    }

    request("GET", "/negotiate?", null, function (answer) {
        token = answer.ConnectionToken;
        request("GET", "/connect?transport=longPolling", null, function (first) {
            invoke("Join", []);
            receive(first);
        });
    });

    // The visitor's box (the store's layout) sends to the operators and has no other form.
    var send = room.querySelector(".send");
    if (send) {
        send.onsubmit = function (event) {
            event.preventDefault();
            invoke("Send", [this.text.value]);
            this.text.value = "";
        };
        return;
    }

    room.querySelector(".reply").onsubmit = function (event) {
        event.preventDefault();
        invoke("Answer", [this.client.value, this.text.value]);
        this.text.value = "";
    };

    room.querySelector(".history").onsubmit = function (event) {
        event.preventDefault();
        invoke("GetHistory", [this.client.value], function (history) {
            JSON.parse(history || "[]").forEach(function (conversation) {
                log(conversation.start + " - " + conversation.end);
                conversation.messages.forEach(function (message) {
                    log("  " + (message.Sender === "1" ? conversation.first : conversation.second) + ": " + message.Data);
                });
            });
        });
    };
})();
