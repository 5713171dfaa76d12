// The store's forms whose actions answer a page's script (JSON, "True"/"False" or nothing) carry
// data-answer: they are posted here and the answer is shown under the form. The checkout's order
// form also carries data-pay (the Payments controller's address): after the order, an online
// payment's details are read from it and the gateway's own form is posted with them.
(function () {
    function send(method, url, body, done) {
        var request = new XMLHttpRequest();
        request.open(method, url);
        request.setRequestHeader("X-Requested-With", "XMLHttpRequest");
        request.onload = function () {
            var answer = request.responseText;
            try { answer = JSON.parse(answer); } catch (e) { }
            done(request.status, answer, request.responseText);
        };
        request.onerror = function () { done(0, null, ""); };
        request.send(body);
    }

    function show(form, text) {
        var line = form.querySelector(".answer");
        if (!line) {
            line = document.createElement("p");
            line.className = "answer";
            form.appendChild(line);
        }
        line.textContent = text;
    }

    function message(status, answer) {
        if (status !== 200) return "The store did not take it (" + status + ").";
        if (answer === "" || answer === true || answer === "True") return "Saved.";
        if (answer === false || answer === "False") return "Not saved.";
        return answer.Message || answer.message || (answer.Status === undefined ? String(answer) : answer.Status ? "Saved." : "Not saved.");
    }

    // An amount as the server wrote it (the signatures are made of that text, not of a float).
    function amount(text, name) {
        var found = new RegExp('"' + name + '":([^,}]+)').exec(text);
        return found ? found[1] : "";
    }

    // By PaymentProcessor_ value: the action that gives the details and the gateway's form.
    var gateways = {
        1: ["GetEpayPaymentDetails", function (d) {
            return [d.EpaySubmitUrl, { PAGE: d.EpayPaymentMode, ENCODED: d.Encoded, CHECKSUM: d.CheckSum, URL_OK: d.EpayOkURL, URL_CANCEL: d.EpayCancelURL }];
        }],
        2: ["GetPaypalPaymentDetails", function (d, text) {
            return [d.PaypalSubmitUrl, { cmd: "_xclick", business: d.PaypalAccountEmail, item_name: d.Description, invoice: d.ProformInvoiceNumber,
                amount: amount(text, "TotalInPaymentProcessorCurrency"), currency_code: d.PaypalCurrency, cancel_return: location.origin + "/" }];
        }],
        6: ["GetInterkassaPaymentDetails", function (d, text) {
            return ["https://sci.interkassa.com/", { ik_co_id: d.KassaID, ik_pm_no: d.ProformInvoiceNumber, ik_am: amount(text, "TotalInPaymentProcessorCurrency"),
                ik_cur: d.InterkassaCurrency, ik_desc: d.Description, ik_suc_u: d.SuccessUrl, ik_suc_m: d.SuccessMethod, ik_fal_u: d.ErrorUrl,
                ik_fal_m: d.ErrorMethod, ik_ia_u: d.InterractionUrl, ik_sign: d.Signature }];
        }]
    };

    function pay(form, gateway) {
        send("GET", form.getAttribute("data-pay") + gateway[0], null, function (status, details, text) {
            if (status !== 200 || !details) {
                show(form, "The order is saved, but the payment service is not set up: the shop will contact you.");
                return;
            }
            var target = gateway[1](details, text);
            var post = document.createElement("form");
            post.method = "post";
            post.action = target[0];
            for (var name in target[1]) {
                var input = document.createElement("input");
                input.type = "hidden";
                input.name = name;
                input.value = target[1][name];
                post.appendChild(input);
            }
            document.body.appendChild(post);
            post.submit();
        });
    }

    document.addEventListener("submit", function (event) {
        var form = event.target;
        if (!form.hasAttribute("data-answer")) return;
        event.preventDefault();
        send(form.method, form.action, new FormData(form), function (status, answer) {
            show(form, message(status, answer));
            var processor = form.elements["paymentDetails.PaymentProcessor"];
            if (form.hasAttribute("data-pay") && answer && answer.Status && processor && gateways[processor.value]) {
                pay(form, gateways[processor.value]);
            }
        });
    });
})();
